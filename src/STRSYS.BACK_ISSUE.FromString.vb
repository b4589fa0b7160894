' Converts fixed-width BACK_ISSUE records between a flat character string and the BACK_ISSUE
' structure, using one of two raw layouts: a 242-character HP layout or a 245-character QDBI
' layout, chosen by the format string. The public FromString lays the string over the matching
' private layout structure through interop marshalling and stores that parse in sHPInt or
' sQDBIInt. It then converts each raw character field into a BACK_ISSUE field with that format's
' conversion helpers. StringToObject returns FromString's result through IMasterfileRetriever, and
' ObjectToString formats the current instance through AsString. The methods with a Try block show
' a message box on failure and then throw an ApplicationException.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

#Region "Database Masterfile Structures"

    Partial Public Structure BACK_ISSUE
        Implements QSSNETBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new BACK_ISSUE from one raw record, where DataFormatString only chooses the
        ''' layout. All BACK_ISSUE values are written to the local rtn. Each field is read by
        ''' wrapping its char array in a new String and passing it to the helper for that layout and
        ''' kind of field. Fields that the chosen layout does not carry keep the defaults of New
        ''' BACK_ISSUE.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BACK_ISSUE
            Try
                Dim rtn As New BACK_ISSUE
                ' Trimming and upper-casing make the match ignore case and padding, so " qdbi"
                ' selects the QDBI layout. Any other value, including an empty one, falls to the
                ' HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parse replaces whatever sQDBIInt held, because it is assigned here
                        ' rather than declared locally. Every QDBI value below is read from it, so
                        ' they all come from the record just parsed.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' The QDBI reference district is three characters wide, where the HP one
                        ' is two, so it goes through DeflateString rather than the plain text
                        ' helper used in the HP branch.
                        rtn.RefDiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                        rtn.RefWhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                        ' The QDBI year is four characters wide, against two in the HP layout, and
                        ' has its own converter.
                        rtn.RefYrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                        rtn.IsNo = HPStrToVBStr(New String(sQDBIInt.IsNo))
                        ' The QDBI record has no second reference key. RefDiNo1, RefWhNo1,
                        ' RefYrNo1 and IsNo1 are therefore filled from the same source fields as
                        ' RefDiNo, RefWhNo, RefYrNo and IsNo, and come out equal to them.
                        rtn.RefDiNo1 = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                        rtn.RefWhNo1 = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                        rtn.RefYrNo1 = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                        rtn.IsNo1 = HPStrToVBStr(New String(sQDBIInt.IsNo))
                        rtn.LineNo = HPStrToVBStr(New String(sQDBIInt.LineNo))
                        ' DiNo, WhNo and YrNo, and further down SkDiNo, SkWhNo, SkYrNo and SiDist,
                        ' are also copied from the reference district, warehouse and year. As a
                        ' result, a QDBI record puts the same district value into five BACK_ISSUE
                        ' fields, while SkNo and SiteNo come from their own QDBI fields.
                        rtn.DiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                        rtn.WhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                        rtn.YrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                        rtn.SkDiNo = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                        rtn.SkWhNo = HPStrToVBStr(New String(sQDBIInt.RefWhNo))
                        rtn.SkYrNo = QDBIYearToVBStr(New String(sQDBIInt.RefYrNo), "XX")
                        rtn.SkNo = HPStrToVBStr(New String(sQDBIInt.SkNo))
                        rtn.SiDist = DeflateString(New String(sQDBIInt.RefDiNo), 2, "0", True)
                        rtn.SiteNo = HPStrToVBStr(New String(sQDBIInt.SiteNo))
                        rtn.PlNo = HPStrToVBStr(New String(sQDBIInt.PlNo))
                        ' QDBI amounts are 12-character signed fields. Each helper result is
                        ' converted to Double here, whereas the HP branch assigns its helpers'
                        ' results directly.
                        rtn.OrderAmt = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.OrderAmt), 2))
                        rtn.OrderRcv = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.OrderRcv), 2))
                        rtn.Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                        rtn.UnitPrice = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.UnitPrice), 4))
                        rtn.Acctclass = HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        rtn.CfFuNo = HPStrToVBStr(New String(sQDBIInt.CfFuNo))
                        rtn.Surcharge = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.Surcharge), 4))
                        rtn.CreditAmt = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.CreditAmt), 2))
                        rtn.CancelAmt = Convert.ToDouble(QDBISignedNumToVar(New String(sQDBIInt.CancelAmt), 2))
                        rtn.Status = HPStrToVBStr(New String(sQDBIInt.Status))
                        ' QDBI dates are eight characters wide, twice the four of the HP layout,
                        ' and use the unsigned-number date converter instead of COMPToVBDate.
                        rtn.DateStamp = HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                        rtn.DateAdded = HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                        rtn.DateChged = HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                        rtn.OprIdAdd = HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                        rtn.OprIdChg = HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                        ' TimeStamp uses the unsigned-number helper with 0 as its second argument.
                        ' Zero and RfuData are not set in this branch and stay at the defaults of
                        ' the new structure.
                        rtn.TimeStamp = HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                    ' Every format other than QDBI reads the 242-character HP layout. Its fields
                    ' map one to one onto the BACK_ISSUE fields of the same names, including Zero
                    ' and RfuData, which only this branch fills.
                    Case Else
                        ' As in the QDBI branch, the parse overwrites sHPInt instead of a local,
                        ' so the record it held before is replaced on each call with this layout.
                        sHPInt = sHPInt.FromString(str)
                        rtn.RefDiNo = HPStrToVBStr(New String(sHPInt.RefDiNo))
                        rtn.RefWhNo = HPStrToVBStr(New String(sHPInt.RefWhNo))
                        rtn.RefYrNo = HPStrToVBStr(New String(sHPInt.RefYrNo))
                        rtn.IsNo = HPStrToVBStr(New String(sHPInt.IsNo))
                        rtn.Zero = HPStrToVBStr(New String(sHPInt.Zero))
                        rtn.RefDiNo1 = HPStrToVBStr(New String(sHPInt.RefDiNo1))
                        rtn.RefWhNo1 = HPStrToVBStr(New String(sHPInt.RefWhNo1))
                        rtn.RefYrNo1 = HPStrToVBStr(New String(sHPInt.RefYrNo1))
                        rtn.IsNo1 = HPStrToVBStr(New String(sHPInt.IsNo1))
                        rtn.LineNo = HPStrToVBStr(New String(sHPInt.LineNo))
                        rtn.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                        rtn.WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
                        rtn.YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                        rtn.SkDiNo = HPStrToVBStr(New String(sHPInt.SkDiNo))
                        rtn.SkWhNo = HPStrToVBStr(New String(sHPInt.SkWhNo))
                        rtn.SkYrNo = HPStrToVBStr(New String(sHPInt.SkYrNo))
                        rtn.SkNo = HPStrToVBStr(New String(sHPInt.SkNo))
                        rtn.SiDist = HPStrToVBStr(New String(sHPInt.SiDist))
                        rtn.SiteNo = HPStrToVBStr(New String(sHPInt.SiteNo))
                        rtn.PlNo = HPStrToVBStr(New String(sHPInt.PlNo))
                        ' HP amounts are six-character fields read as unsigned numbers with 0 as
                        ' the second argument. UnitPrice and Surcharge are also six characters but
                        ' go through COMP3ToVar instead.
                        rtn.OrderAmt = HPUnsignedNumToVar(New String(sHPInt.OrderAmt), 0)
                        rtn.OrderRcv = HPUnsignedNumToVar(New String(sHPInt.OrderRcv), 0)
                        rtn.Desc = HPStrToVBStr(New String(sHPInt.Desc))
                        rtn.UnitPrice = COMP3ToVar(New String(sHPInt.UnitPrice), 7, 4)
                        rtn.Acctclass = HPStrToVBStr(New String(sHPInt.Acctclass))
                        rtn.CfFuNo = HPStrToVBStr(New String(sHPInt.CfFuNo))
                        rtn.Surcharge = COMP3ToVar(New String(sHPInt.Surcharge), 7, 4)
                        rtn.CreditAmt = HPUnsignedNumToVar(New String(sHPInt.CreditAmt), 0)
                        rtn.CancelAmt = HPUnsignedNumToVar(New String(sHPInt.CancelAmt), 0)
                        rtn.Status = HPStrToVBStr(New String(sHPInt.Status))
                        ' HP dates and the timestamp are four-character fields read with the COMP
                        ' converters, half the width of their QDBI counterparts.
                        rtn.DateStamp = COMPToVBDate(New String(sHPInt.DateStamp))
                        rtn.DateAdded = COMPToVBDate(New String(sHPInt.DateAdded))
                        rtn.DateChged = COMPToVBDate(New String(sHPInt.DateChged))
                        rtn.OprIdAdd = HPStrToVBStr(New String(sHPInt.OprIdAdd))
                        rtn.OprIdChg = HPStrToVBStr(New String(sHPInt.OprIdChg))
                        rtn.TimeStamp = COMPToVar(New String(sHPInt.TimeStamp), 0)
                        rtn.RfuData = HPStrToVBStr(New String(sHPInt.RfuData))
                End Select
                ' Both branches reach this point with rtn filled for their layout. An exception
                ' from any helper skips the Return and goes to the handler.
                Return rtn
            Catch ex As Exception
                ' The message box blocks until it is dismissed, and only then is the
                ' ApplicationException thrown. The new exception carries the original message and
                ' stack trace as text but not the original exception object, so callers catch
                ' ApplicationException whatever the cause.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises the current BACK_ISSUE instance by passing DataFormatString on to AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ObjectToString = AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new BACK_ISSUE parsed by FromString, boxed as IMasterfileRetriever. The
        ''' BACK_ISSUE fields of the instance it is called on are left as they were, so callers must
        ''' take the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            StringToObject = FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Raw HP record layout. Each field is a char array marshalled in place at its SizeConst
        ''' length, one byte per character under the default ANSI character set of a VB structure,
        ''' giving 242 bytes in declaration order. Reordering, resizing or inserting a field shifts
        ''' every later offset and changes what FromString and AsString read and write.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefWhNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Zero As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefDiNo1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefWhNo1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefYrNo1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo1 As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkWhNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkYrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SkNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SiDist As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SiteNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PlNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend OrderAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend OrderRcv As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Desc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend UnitPrice As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Acctclass As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CfFuNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Surcharge As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend CreditAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend CancelAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateStamp As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateAdded As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateChged As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdAdd As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdChg As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeStamp As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)>
            Friend RfuData As Char()

            ''' <summary>
            ''' Turns the structure back into its record string. It marshals the structure into a
            ''' block of unmanaged memory of the layout's size, copies the bytes out, frees the
            ''' block, and maps each byte to one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) is 242 for this layout, and the block, the array and the copy all
                    ' use it, so the output has exactly one character per byte of the layout.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each char array into the block at its layout
                        ' offset.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' The string is built after the block is freed, using only the managed copy in
                    ' arr.
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Lays a raw string over the HP layout and returns the filled structure; the instance
            ''' it is called on supplies only the size and type. For a 100-character input, padding
            ''' turns bytes 100 to 241 into spaces, so the last four characters of Desc and every
            ''' later field read as blanks.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As System.IntPtr
                    ' StringToHGlobalAnsi writes one ANSI byte per character plus a terminator.
                    ' PtrToStructure then reads 242 bytes from that buffer, so a shorter str is
                    ' first padded with spaces to 242 characters and the read stays inside the
                    ' buffer.
                    ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' PtrToStructure copies the first 242 bytes into a new boxed HPStruct, filling
                    ' each char array in declaration order. Any input beyond 242 characters is
                    ' never read.
                    Dim obj As Object = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When str is Nothing, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing for it. This line then supplies a default
                    ' HPStruct whose arrays are all Nothing.
                    Dim rtn As HPStruct = If(obj Is Nothing, New HPStruct, CType(obj, HPStruct))
                    ' The buffer can be freed here because the returned structure holds managed
                    ' copies of the characters.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    FromString = rtn
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string length equals the byte
            ''' count, for example 242 for an HP record. Byte values above 127 go through an ANSI
            ''' code page, matching the ANSI conversion FromString uses in the other direction.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim iLen As Integer
                    iLen = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' A Nothing array yields a blank record of SizeOf(sHPInt) spaces, which is 242
                    ' for an HPStruct.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), iLen)
                        Exit Function
                    End If
                    Dim sb As New System.Text.StringBuilder()
                    Dim nByt As Byte
                    For Each nByt In byteArray
                        sb.Append(Chr(nByt))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes with UnicodeEncoding, which writes two bytes per character, so a
            ''' 242-character record gives 484 bytes. The result is therefore not the inverse of
            ''' ByteArrayToString's one-byte-per-character mapping. A Nothing argument makes
            ''' GetBytes throw, and the handler turns that into an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim byteConverter As New System.Text.UnicodeEncoding
                    StringToByteArray = byteConverter.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Raw QDBI record layout, 245 bytes under the same one-byte-per-character marshalling.
            ''' It has a single reference key with a three-character district and a four-character
            ''' year. It has none of the HP layout's duplicated key fields, Zero or RfuData, and its
            ''' amounts and dates are twice the HP widths: 12-character amounts and 8-character
            ''' dates.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RefDiNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RefWhNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RefYrNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo As Char()
            ''' <summary>
            ''' LineNo sits at bytes 15 to 18, after the 3+2+4+6 bytes of the reference key, whereas
            ''' the HP LineNo is at bytes 28 to 31. QDBI offsets therefore differ from the HP ones
            ''' from the second field onward.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SkNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SiteNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)>
            Friend PlNo As Char()
            ''' <summary>
            ''' OrderAmt starts at byte 35 and Desc at byte 59 here, against 62 and 74 in the HP
            ''' layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend OrderAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend OrderRcv As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Desc As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend UnitPrice As Char()
            ''' <summary>
            ''' Acctclass is 50 characters here, against 40 in the HP layout.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Acctclass As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend CfFuNo As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend Surcharge As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend CreditAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)>
            Friend CancelAmt As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateStamp As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateAdded As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend DateChged As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdAdd As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OprIdChg As Char()
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TimeStamp As Char()

            ''' <summary>
            ''' Follows the same marshal, copy and free sequence as the HP AsString and produces a
            ''' 245-character string for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        ' The block is freed in Finally for the same reason as in the HP AsString,
                        ' so a failed marshal or copy still releases it.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>BACK_ISSUE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

#End Region

End Class
