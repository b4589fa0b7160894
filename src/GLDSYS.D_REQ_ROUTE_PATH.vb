' Converts a route-path record between its string fields and one of two fixed-width text layouts,
' chosen by a format name: "QDBI", or the HP layout for any other value. Serialising copies each
' field into the matching private layout structure (sQDBIInt or sHPInt), padding it to width and
' putting blanks in place of Nothing. That structure is then marshalled to unmanaged memory and
' read back as one character per byte. Parsing runs the other way: the text is copied to unmanaged
' memory as ANSI, marshalled into the layout structure, and converted field by field into a new
' D_REQ_ROUTE_PATH. The two layout instances are scratch buffers that each call overwrites, and
' the IMasterfileRetriever members only forward to AsString and FromString.
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure D_REQ_ROUTE_PATH
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns this record as fixed-width text, 105 characters for QDBI and 94 for HP. Both
        ''' layouts carry the same values in the same order, but field widths and number encodings
        ''' differ. Any exception is shown in a message box and then thrown again as an
        ''' ApplicationException whose message carries the original message and stack trace as text.
        ''' </summary>
        Public Function AsString(DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim str As String
            Dim strFormat As String
            ' The format name is trimmed and upper-cased first, so " qdbi " also selects the QDBI
            ' layout. Every other value selects the HP branch.
            strFormat = Trim(UCase(DataFormatString))
            If strFormat = "QDBI" Then
                Try
                    ' Every field of sQDBIInt is assigned before it is marshalled, so nothing from
                    ' an earlier call can leak into the output. Missing that rule for a new field
                    ' would leave stale or unset data in its slot.
                    With sQDBIInt
                        If Me.RqrpDiRoute Is Nothing Then
                            ' The QDBI slot for RqrpDiRoute is 3 wide, against 2 in the HP layout.
                            ' The value goes through InflateString, and FromString reverses this
                            ' with DeflateString(…, 2).
                            .RqrpDiRoute = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        Else
                            .RqrpDiRoute = QSSHPNET.InflateString(Me.RqrpDiRoute.PadRight(3), 3, "0", False)
                        End If
                        If Me.RqrpRoute Is Nothing Then
                            .RqrpRoute = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            ' PadRight widens short values before conversion. For example, "AB"
                            ' becomes "AB" followed by 10 spaces, which fills the 12-character
                            ' slot at offsets 3 to 14 of the QDBI text.
                            .RqrpRoute = QSSHPNET.VBStrToHPStr(Me.RqrpRoute.PadRight(12), 12)
                        End If
                        If Me.RqrpSeq Is Nothing Then
                            .RqrpSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqrpSeq = QSSHPNET.VBStrToHPStr(Me.RqrpSeq.PadRight(2), 2)
                        End If
                        If Me.RqrpNode Is Nothing Then
                            .RqrpNode = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            .RqrpNode = QSSHPNET.VBStrToHPStr(Me.RqrpNode.PadRight(12), 12)
                        End If
                        If Me.RqrpReferred Is Nothing Then
                            .RqrpReferred = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RqrpReferred = QSSHPNET.VBStrToHPStr(Me.RqrpReferred.PadRight(1), 1)
                        End If
                        If Me.RqrpReferredRfu Is Nothing Then
                            .RqrpReferredRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RqrpReferredRfu = QSSHPNET.VBStrToHPStr(Me.RqrpReferredRfu.PadRight(1), 1)
                        End If
                        If Me.RqrpRfu Is Nothing Then
                            .RqrpRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        Else
                            .RqrpRfu = QSSHPNET.VBStrToHPStr(Me.RqrpRfu.PadRight(50), 50)
                        End If
                        ' The audit date and time are stored as unsigned numbers in 8-character
                        ' slots here, while the HP branch uses COMP values in 4-character slots.
                        ' These are the only fields that are not passed through VBStrToHPStr or
                        ' InflateString.
                        .RqrpAuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.RqrpAuditDate)
                        .RqrpAuditTime = QSSHPNET.VarToHPUnsignedNum(Me.RqrpAuditTime, 8, 0)
                        ' RqrpAuditId is 8 wide in the QDBI layout but 4 wide in the HP layout
                        ' below. A value longer than 4 therefore fits only in QDBI.
                        If Me.RqrpAuditId Is Nothing Then
                            .RqrpAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        Else
                            .RqrpAuditId = QSSHPNET.VBStrToHPStr(Me.RqrpAuditId.PadRight(8), 8)
                        End If
                        ' The QDBI layout has no RqrpDiNode slot, so that field is not written in
                        ' this branch.
                        str = sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The box is shown before the exception is raised, so callers that catch the
                    ' exception still block on the dialog. The original exception travels only as
                    ' text, not as an inner exception.
                    MsgBox("Error in public AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP branch writes all eleven fields, including RqrpDiNode. Its widths add
                    ' up to 94: 2+12+2+2+12+1+1+50+4+4+4.
                    With sHPInt
                        If Me.RqrpDiRoute Is Nothing Then
                            ' In the HP layout RqrpDiRoute is plain text padded to 2, with no
                            ' inflation step.
                            .RqrpDiRoute = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqrpDiRoute = QSSHPNET.VBStrToHPStr(Me.RqrpDiRoute.PadRight(2), 2)
                        End If
                        If Me.RqrpRoute Is Nothing Then
                            .RqrpRoute = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            .RqrpRoute = QSSHPNET.VBStrToHPStr(Me.RqrpRoute.PadRight(12), 12)
                        End If
                        If Me.RqrpSeq Is Nothing Then
                            .RqrpSeq = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqrpSeq = QSSHPNET.VBStrToHPStr(Me.RqrpSeq.PadRight(2), 2)
                        End If
                        If Me.RqrpDiNode Is Nothing Then
                            .RqrpDiNode = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        Else
                            .RqrpDiNode = QSSHPNET.VBStrToHPStr(Me.RqrpDiNode.PadRight(2), 2)
                        End If
                        If Me.RqrpNode Is Nothing Then
                            .RqrpNode = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        Else
                            .RqrpNode = QSSHPNET.VBStrToHPStr(Me.RqrpNode.PadRight(12), 12)
                        End If
                        If Me.RqrpReferred Is Nothing Then
                            .RqrpReferred = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RqrpReferred = QSSHPNET.VBStrToHPStr(Me.RqrpReferred.PadRight(1), 1)
                        End If
                        If Me.RqrpReferredRfu Is Nothing Then
                            .RqrpReferredRfu = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        Else
                            .RqrpReferredRfu = QSSHPNET.VBStrToHPStr(Me.RqrpReferredRfu.PadRight(1), 1)
                        End If
                        If Me.RqrpRfu Is Nothing Then
                            .RqrpRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                        Else
                            .RqrpRfu = QSSHPNET.VBStrToHPStr(Me.RqrpRfu.PadRight(50), 50)
                        End If
                        ' COMP encoding keeps the audit date and time in 4 characters each,
                        ' against 8 in the QDBI layout.
                        .RqrpAuditDate = QSSHPNET.VBDateToCOMP(Me.RqrpAuditDate)
                        .RqrpAuditTime = QSSHPNET.VarToCOMP(Me.RqrpAuditTime, 8, 0)
                        If Me.RqrpAuditId Is Nothing Then
                            .RqrpAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        Else
                            .RqrpAuditId = QSSHPNET.VBStrToHPStr(Me.RqrpAuditId.PadRight(4), 4)
                        End If
                        ' The slot order follows HPStruct's field order. RqrpAuditId, for example,
                        ' always occupies offsets 90 to 93 of the result.
                        str = sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
            Return str
        End Function

        ''' <summary>
        ''' Builds a new record from fixed-width text without changing this instance's own fields.
        ''' Only the shared scratch structure for the chosen layout is overwritten. The format name
        ''' is normalised as in AsString, so the same name must be used for both directions.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As D_REQ_ROUTE_PATH
            Try
                ' Fields that a branch does not assign stay Nothing in the returned structure.
                Dim strOut As New D_REQ_ROUTE_PATH
                Dim strFormat As String
                strFormat = Trim(UCase(DataFormatString))
                If strFormat = "QDBI" Then
                    ' The text is first marshalled into the QDBI layout. Each slot is then
                    ' converted back, with the inverse of the function AsString used for it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    strOut.RqrpDiRoute = QSSHPNET.DeflateString(sQDBIInt.RqrpDiRoute, 2)
                    strOut.RqrpRoute = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpRoute)
                    strOut.RqrpSeq = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpSeq)
                    strOut.RqrpDiNode = QSSHPNET.DeflateString(sQDBIInt.RqrpDiRoute, 2)
                    strOut.RqrpNode = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpNode)
                    strOut.RqrpReferred = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpReferred)
                    strOut.RqrpReferredRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpReferredRfu)
                    strOut.RqrpRfu = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpRfu)
                    ' The unsigned-number audit slots are decoded into a date and a variant value,
                    ' mirroring VBDateToHPUnsignedNum and VarToHPUnsignedNum in AsString.
                    strOut.RqrpAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.RqrpAuditDate)
                    strOut.RqrpAuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.RqrpAuditTime)
                    strOut.RqrpAuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.RqrpAuditId)
                Else
                    ' In the HP layout every text slot is decoded with HPStrToVBStr, including
                    ' RqrpDiNode at offsets 16 to 17.
                    sHPInt = sHPInt.FromString(str)
                    strOut.RqrpDiRoute = QSSHPNET.HPStrToVBStr(sHPInt.RqrpDiRoute)
                    strOut.RqrpRoute = QSSHPNET.HPStrToVBStr(sHPInt.RqrpRoute)
                    strOut.RqrpSeq = QSSHPNET.HPStrToVBStr(sHPInt.RqrpSeq)
                    strOut.RqrpDiNode = QSSHPNET.HPStrToVBStr(sHPInt.RqrpDiNode)
                    strOut.RqrpNode = QSSHPNET.HPStrToVBStr(sHPInt.RqrpNode)
                    strOut.RqrpReferred = QSSHPNET.HPStrToVBStr(sHPInt.RqrpReferred)
                    strOut.RqrpReferredRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqrpReferredRfu)
                    strOut.RqrpRfu = QSSHPNET.HPStrToVBStr(sHPInt.RqrpRfu)
                    ' COMP slots are decoded with COMPToVBDate and COMPToVar, the inverses of the
                    ' calls in the HP branch of AsString.
                    strOut.RqrpAuditDate = QSSHPNET.COMPToVBDate(sHPInt.RqrpAuditDate)
                    strOut.RqrpAuditTime = QSSHPNET.COMPToVar(sHPInt.RqrpAuditTime)
                    strOut.RqrpAuditId = QSSHPNET.HPStrToVBStr(sHPInt.RqrpAuditId)
                End If
                Return strOut
            Catch ex As Exception
                MsgBox("Error in " + "Public" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in " + "Public" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The result depends only on this instance and the format name, whatever obj is passed.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new record is returned boxed as the interface. This instance's own fields are left
        ''' as they were.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        '*************************************************************
        '*  HP (Internal) structures and routines
        '*************************************************************
        Private Structure HPStruct
            ''' <summary>
            ''' The fields are laid out in declaration order, one byte per character, for a width of
            ''' 94. The offsets are: DiRoute 0–1, Route 2–13, Seq 14–15, DiNode 16–17, Node 18–29,
            ''' Referred 30, ReferredRfu 31, Rfu 32–81, AuditDate 82–85, AuditTime 86–89, AuditId
            ''' 90–93.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqrpDiRoute As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqrpRoute As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqrpSeq As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqrpDiNode As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqrpNode As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqrpReferred As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqrpReferredRfu As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend RqrpRfu As Char()
            ''' <summary>
            ''' These last three slots are 4 characters each, enough for the COMP-encoded date and
            ''' time and the shorter audit id.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqrpAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqrpAuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RqrpAuditId As Char()

            ''' <summary>
            ''' Flattens the structure into a string of exactly Marshal.SizeOf(Me) characters. It
            ''' copies the structure into a temporary unmanaged block, then turns each byte of that
            ''' block into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The array is sized to the marshalled width, so the Copy below fills it
                    ' exactly with no leftover bytes.
                    Dim byteArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArr, 0, size)
                    Finally
                        ' The block is freed in Finally, so it is released even when
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte maps to a single character, so the returned length equals the
                    ' layout width: 94 here.
                    Return ByteArrayToString(byteArr)
                Catch ex As Exception
                    MsgBox("Error in " + "Internal" + " AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "Internal" + " AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses text into a new HPStruct and leaves the current value untouched. Callers
            ''' assign the result back, as FromString in the outer structure does with sHPInt.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight pads a short input to the layout width. A Nothing input is passed
                    ' on unpadded instead.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads exactly the layout width, 94 bytes, from the start
                    ' of the ANSI copy. Characters past that width are ignored, and a shorter
                    ' str has been padded with spaces to that many characters.
                    Dim i As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, [GetType]())
                    ' If PtrToStructure yields Nothing, an empty HPStruct with unassigned arrays
                    ' is returned in its place.
                    Dim temp As HPStruct = If((i Is Nothing), New HPStruct, DirectCast(i, HPStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in " + "Internal" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "Internal" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr. The string is therefore as long as the
            ''' array, and every character comes from a single byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim s As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' When no array is given, the result is a run of spaces as long as the
                    ' marshalled width of sHPInt. The AsString methods shown always pass a freshly
                    ' allocated array.
                    If byteArray Is Nothing Then Return New String(Space(1), s)
                    Dim sb = New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in " + "ByteArrayToString" + ".  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "ByteArrayToString" + ".  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding yields two bytes per character, UTF-16 little-endian. This differs
            ''' from the one-byte-per-character form that ByteArrayToString and the ANSI copy in
            ''' FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in " + "StringToByteArray" + ".  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "StringToByteArray" + ".  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        'Internal HP structure instance
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout is 105 characters wide and has no DiNode slot. The offsets are:
            ''' DiRoute 0–2, Route 3–14, Seq 15–16, Node 17–28, Referred 29, ReferredRfu 30, Rfu
            ''' 31–80, AuditDate 81–88, AuditTime 89–96, AuditId 97–104.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend RqrpDiRoute As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqrpRoute As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RqrpSeq As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=12)>
            Friend RqrpNode As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqrpReferred As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=1)>
            Friend RqrpReferredRfu As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend RqrpRfu As Char()
            ''' <summary>
            ''' The audit slots are 8 characters each to hold the unsigned-number encoding and the
            ''' wider audit id.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqrpAuditDate As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqrpAuditTime As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend RqrpAuditId As Char()

            ''' <summary>
            ''' Works like HPStruct.AsString but over the 105-character QDBI layout. The marshalled
            ''' block is freed in Finally, and each byte becomes one character of the result.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArr, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(byteArr)
                Catch ex As Exception
                    MsgBox("Error in " + "Internal" + " AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "Internal" + " AsString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses text into a new QDBIStruct without changing the current value. The outer
            ''' FromString assigns the result to sQDBIInt.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' The layout width here is 105 bytes. A shorter str has been padded with
                    ' spaces to 105 characters, and anything beyond that is ignored.
                    Dim i As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, [GetType]())
                    ' If PtrToStructure yields Nothing, an empty QDBIStruct with unassigned arrays
                    ' takes its place. Its slots are then passed as they are to the conversion
                    ' functions in the outer FromString.
                    Dim temp As QDBIStruct = If((i Is Nothing), New QDBIStruct, DirectCast(i, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return temp
                Catch ex As Exception
                    MsgBox("Error in " + "Internal" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in " + "Internal" + " FromString.  Class>" + "GLDSYS" + " and structure>" + "D_REQ_ROUTE_PATH" + ".  " + "message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        'Internal Q DBI structure instance
    End Structure

End Class
