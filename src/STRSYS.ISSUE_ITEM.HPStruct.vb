Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

#Region "Structure Definitions"

    Partial Public Structure ISSUE_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width HP record. Each Char array is marshaled inline, sized by its SizeConst and
        ''' placed in declaration order, so the order and sizes of these fields define the bytes
        ''' that AsString writes and FromString reads. Under the default ANSI character marshaling
        ''' each character takes one byte, and the widths here add up to 330. Changing one width or
        ''' the order of fields moves every later field in the record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefWhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend IsNo() As Char
            ''' <summary>
            ''' Zero and the ...1 reference fields exist only in this layout. When a QDBI record is
            ''' read, the ...1 fields are filled from the plain reference fields instead.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Zero() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDiNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefWhNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefYrNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend IsNo1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkWhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SkYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend SiDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiteNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PlNo() As Char
            ''' <summary>
            ''' Six characters hold the 6 unsigned digits that AsString writes with
            ''' VarToHPUnsignedNum(OrderAmt, 6, 0). CreditAmt and CancelAmt use the same width and
            ''' call.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend OrderAmt() As Char
            ''' <summary>
            ''' The width fits the COMP-3 counts used in AsString. 7 digits plus 4 decimals plus a
            ''' sign nibble make 12 nibbles, which is 6 bytes. In the same way AddCharge (5+2+1 = 8
            ''' nibbles) and the percentages (3+4+1 = 8 nibbles) each need 4 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend UnitPrice() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Surcharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AddCharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend WhScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend WhScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend ScScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend ScScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SkScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend SkScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend CreditAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend CancelAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Status() As Char
            ''' <summary>
            ''' Dates and TimeStamp are 4-character COMP fields here. The 8-digit timestamp limit of
            ''' 99,999,999 fits in 32 bits.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TimeStamp() As Char
            ''' <summary>
            ''' RfuData closes the record and has no counterpart in QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend RfuData() As Char
            ''' <summary>
            ''' Copies the structure into unmanaged memory through the marshaler and reads it back
            ''' byte by byte. The string therefore has one character per byte of the layout, 330 for
            ''' this structure, with every field at its fixed offset.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arrBy(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block comes from AllocHGlobal and is owned here until FreeHGlobal
                    ' releases it in the Finally below.
                    Dim ptrMem As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' StructureToPtr writes each Char array into its SizeConst slot in
                        ' declaration order. This is where the attributes above take effect.
                        Marshal.StructureToPtr(Me, ptrMem, True)

                        Marshal.Copy(ptrMem, arrBy, 0, iLen)

                    Finally
                        ' The Finally releases the block even when StructureToPtr or Copy throws.
                        ' Without it, each failed conversion would keep its unmanaged memory.
                        Marshal.FreeHGlobal(ptrMem)
                    End Try
                    ' Conversion runs after the memory is freed, which is fine because arrBy is a
                    ' managed copy.
                    Return ByteArrayToString(arrBy)
                Catch ex As Exception
                    ' The public AsString also catches Exception. A failure here therefore shows
                    ' this box first, then the public one, and the public message nests this
                    ' message and stack trace inside its own text.
                    MsgBox("Error in Internal AsString.  " & _
                    "Class>STRSYS and structure>" & _
                    "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
                        ex.StackTrace.ToString)
                    Throw New System.ApplicationException( _
                 "Error in Internal AsString.  " & _
                 "Class>STRSYS and structure>" & _
                 "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
                ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reverse of AsString. The text is copied into unmanaged memory as ANSI, and the
            ''' marshaler builds a new HPStruct from those bytes. The result is returned, and the
            ''' caller assigns it to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim ptrMem As IntPtr = _
                        Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))

                    Dim result As Object = _
                        Marshal.PtrToStructure(ptrMem, Me.GetType)

                    ' The Nothing test covers the case where the marshaler returns no object. That
                    ' case yields a default HPStruct instead of a failed cast.
                    FromString = (If(result Is Nothing, New HPStruct, CType( _
                             result, HPStruct)))

                    Marshal.FreeHGlobal(ptrMem)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " & _
            "Class>STRSYS and structure>" & _
            "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
                ex.StackTrace.ToString)
                    Throw New System.ApplicationException( _
          "Error in Internal FromString.  " & _
          "Class>STRSYS and structure>" & _
          "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
         ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes exactly one character through Chr, so the output length equals the
            ''' array length and the byte order is kept.
            ''' </summary>
            Private Shared Function ByteArrayToString( _
                          ByVal byteArray As Byte()) As String
                Try
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' CType(Space(1), Char) is a single space. A Nothing array therefore
                        ' yields a blank record as long as the HP layout, 330 spaces.
                        Return New String(CType(Space(1), Char), iLen)
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
            "Class>STRSYS and structure>" & _
            "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
                ex.StackTrace.ToString)
                    Throw New System.ApplicationException( _
          "Error in ByteArrayToString.  " & _
          "Class>STRSYS and structure>" & _
          "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
         ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding gives UTF-16 little-endian with no byte order mark from GetBytes, so
            ''' each character yields two bytes and "AB" becomes 4 bytes. ByteArrayToString instead
            ''' works at one byte per character.
            ''' </summary>
            Private Shared Function StringToByteArray( _
                          ByVal str As String) As Byte()
                Try
                    Dim encoding As New  _
                         System.Text.UnicodeEncoding

                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
   "Class>STRSYS and structure>" & _
   "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
       ex.StackTrace.ToString)
                    Throw New System.ApplicationException( _
             "Error in StringToByteArray.  " & _
             "Class>STRSYS and structure>" & _
             "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
            ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI record: same inline Char-array marshaling as HPStruct, but with wider fields
            ''' and fewer of them, adding up to 370 characters. Each signed numeric width is one
            ''' more than the digit plus decimal counts given to VarToQDBISignedNum in AsString:
            ''' 9+2+1 = 12 for OrderAmt, 6+2+1 = 9 for AddCharge, and 3+4+1 = 8 for the percentages.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RefDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefWhNo() As Char
            ''' <summary>
            ''' Four characters hold the year that AsString pads to 4 and converts with the "XXXX"
            ''' picture. FromString reads it back with the "XX" picture.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RefYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend IsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend SiteNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend PlNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend OrderAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend UnitPrice() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend Surcharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend AddCharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend Acctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend WhScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend WhScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend ScScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend ScScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SkScPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> _
            Friend SkScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend CreditAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend CancelAmt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Status() As Char
            ''' <summary>
            ''' Dates, operator ids and TimeStamp each take 8 characters. Dates and TimeStamp are
            ''' written as unsigned numbers, not COMP.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateChged() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend OprIdChg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TimeStamp() As Char
        End Structure

        ''' <summary>
        ''' Parses a record in the named layout into a new ISSUE_ITEM. The name is trimmed and
        ''' upper-cased exactly as in AsString, so both directions agree that any name other than
        ''' "QDBI" means HP. The raw parsed record is kept in sQDBIInt or sHPInt, the same fields
        ''' AsString fills before formatting, so each call replaces what the other left there.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ISSUE_ITEM
            Try
                ' Every field of the result is set from tmp. Fields that a branch does not assign
                ' keep whatever this constructor gives them.
                Dim tmp As New ISSUE_ITEM(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parsing replaces the contents of sQDBIInt, and every assignment below
                        ' reads from it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' DeflateString narrows the 3-character district back to 2 with the "0"
                        ' fill. This undoes the InflateString widening done in AsString.
                        tmp.RefDiNo = DeflateString( _
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        tmp.RefWhNo = HPStrToVBStr( _
                            New String(sQDBIInt.RefWhNo))
                        tmp.RefYrNo = QDBIYearToVBStr( _
                            New String(sQDBIInt.RefYrNo), "XX")
                        tmp.IsNo = HPStrToVBStr( _
                            New String(sQDBIInt.IsNo))
                        ' The QDBI record holds no separate ...1 values, so RefDiNo1 through IsNo1
                        ' get the same decoded reference district, warehouse, year and issue
                        ' number as the plain fields.
                        tmp.RefDiNo1 = DeflateString( _
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        tmp.RefWhNo1 = HPStrToVBStr( _
                            New String(sQDBIInt.RefWhNo))
                        tmp.RefYrNo1 = QDBIYearToVBStr( _
                            New String(sQDBIInt.RefYrNo), "XX")
                        tmp.IsNo1 = HPStrToVBStr( _
                            New String(sQDBIInt.IsNo))
                        tmp.LineNo = HPStrToVBStr( _
                            New String(sQDBIInt.LineNo))
                        ' DiNo, WhNo, YrNo, SkDiNo, SkWhNo, SkYrNo and SiDist have no QDBI field
                        ' either and are taken from the reference district, warehouse and year.
                        ' Zero and RfuData are not set in this branch.
                        tmp.DiNo = DeflateString( _
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        tmp.WhNo = HPStrToVBStr( _
                            New String(sQDBIInt.RefWhNo))
                        tmp.YrNo = QDBIYearToVBStr( _
                            New String(sQDBIInt.RefYrNo), "XX")
                        tmp.SkDiNo = DeflateString( _
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        tmp.SkWhNo = HPStrToVBStr( _
                            New String(sQDBIInt.RefWhNo))
                        tmp.SkYrNo = QDBIYearToVBStr( _
                            New String(sQDBIInt.RefYrNo), "XX")
                        tmp.SkNo = HPStrToVBStr( _
                            New String(sQDBIInt.SkNo))
                        tmp.SiDist = DeflateString( _
                            New String(sQDBIInt.RefDiNo), 2, "0", True)
                        tmp.SiteNo = HPStrToVBStr( _
                            New String(sQDBIInt.SiteNo))
                        tmp.PlNo = HPStrToVBStr( _
                            New String(sQDBIInt.PlNo))
                        ' The decimal count of 2 matches the one AsString passes for OrderAmt. The
                        ' value is then forced to Double.
                        tmp.OrderAmt = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.OrderAmt), 2))
                        tmp.UnitPrice = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.UnitPrice), 4))
                        tmp.Surcharge = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.Surcharge), 4))
                        tmp.AddCharge = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.AddCharge), 2))
                        tmp.Acctclass = HPStrToVBStr( _
                            New String(sQDBIInt.Acctclass))
                        tmp.WhScPer = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.WhScPer), 4))
                        tmp.WhScAcctclass = HPStrToVBStr( _
                            New String(sQDBIInt.WhScAcctclass))
                        tmp.ScScPer = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.ScScPer), 4))
                        tmp.ScScAcctclass = HPStrToVBStr( _
                            New String(sQDBIInt.ScScAcctclass))
                        tmp.SkScPer = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.SkScPer), 4))
                        tmp.SkScAcctclass = HPStrToVBStr( _
                            New String(sQDBIInt.SkScAcctclass))
                        tmp.CreditAmt = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.CreditAmt), 2))
                        tmp.CancelAmt = Convert.ToDouble( _
                            QDBISignedNumToVar( _
                            New String(sQDBIInt.CancelAmt), 2))
                        tmp.Status = HPStrToVBStr( _
                            New String(sQDBIInt.Status))
                        tmp.DateAdded = HPUnsignedNumToVBDate( _
                            New String(sQDBIInt.DateAdded))
                        tmp.DateChged = HPUnsignedNumToVBDate( _
                            New String(sQDBIInt.DateChged))
                        tmp.OprIdAdd = HPStrToVBStr( _
                            New String(sQDBIInt.OprIdAdd))
                        tmp.OprIdChg = HPStrToVBStr( _
                            New String(sQDBIInt.OprIdChg))
                        ' The 8-character field holds at most 99,999,999, which fits in Integer,
                        ' so the CType cannot overflow on a well-formed record.
                        tmp.TimeStamp = CType(HPUnsignedNumToVar( _
                                    New String(sQDBIInt.TimeStamp), 0), Integer)
                    Case Else
                        ' The HP branch is also the default, so an unknown format name parses the
                        ' text as an HP record.
                        sHPInt = sHPInt.FromString(str)
                        tmp.RefDiNo = HPStrToVBStr( _
                         New String(sHPInt.RefDiNo))

                        tmp.RefWhNo = HPStrToVBStr( _
                            New String(sHPInt.RefWhNo))

                        tmp.RefYrNo = HPStrToVBStr( _
                            New String(sHPInt.RefYrNo))

                        tmp.IsNo = HPStrToVBStr( _
                                New String(sHPInt.IsNo))

                        tmp.Zero = HPStrToVBStr( _
                          New String(sHPInt.Zero))

                        tmp.RefDiNo1 = HPStrToVBStr( _
                         New String(sHPInt.RefDiNo1))

                        tmp.RefWhNo1 = HPStrToVBStr( _
                            New String(sHPInt.RefWhNo1))

                        tmp.RefYrNo1 = HPStrToVBStr( _
                            New String(sHPInt.RefYrNo1))

                        tmp.IsNo1 = HPStrToVBStr( _
                                New String(sHPInt.IsNo1))

                        tmp.LineNo = HPStrToVBStr( _
                                New String(sHPInt.LineNo))

                        tmp.DiNo = HPStrToVBStr( _
                        New String(sHPInt.DiNo))

                        tmp.WhNo = HPStrToVBStr( _
                            New String(sHPInt.WhNo))

                        tmp.YrNo = HPStrToVBStr( _
                            New String(sHPInt.YrNo))

                        tmp.SkDiNo = HPStrToVBStr( _
                          New String(sHPInt.SkDiNo))

                        tmp.SkWhNo = HPStrToVBStr( _
                            New String(sHPInt.SkWhNo))

                        tmp.SkYrNo = HPStrToVBStr( _
                            New String(sHPInt.SkYrNo))

                        tmp.SkNo = HPStrToVBStr( _
                                New String(sHPInt.SkNo))

                        tmp.SiDist = HPStrToVBStr( _
                       New String(sHPInt.SiDist))

                        tmp.SiteNo = HPStrToVBStr( _
                            New String(sHPInt.SiteNo))

                        tmp.PlNo = HPStrToVBStr( _
                            New String(sHPInt.PlNo))

                        ' Read with 0 decimals, the same count AsString uses when it writes the
                        ' 6-digit unsigned amount. CreditAmt and CancelAmt follow the same rule.
                        tmp.OrderAmt = HPUnsignedNumToVar( _
                                New String(sHPInt.OrderAmt), 0)

                        ' COMP3ToVar receives the same digit and decimal counts that AsString
                        ' passes to VarToCOMP3. These counts must stay in step with the field
                        ' widths in HPStruct, where 7+4 digits fill 6 bytes.
                        tmp.UnitPrice = COMP3ToVar( _
                                New String(sHPInt.UnitPrice), 7, 4)
                        tmp.Surcharge = COMP3ToVar( _
                                New String(sHPInt.Surcharge), 7, 4)
                        tmp.AddCharge = COMP3ToVar( _
                                 New String(sHPInt.AddCharge), 5, 2)
                        tmp.Acctclass = HPStrToVBStr( _
                          New String(sHPInt.Acctclass))

                        tmp.WhScPer = COMP3ToVar( _
                            New String(sHPInt.WhScPer), 3, 4)

                        tmp.WhScAcctclass = HPStrToVBStr( _
                          New String(sHPInt.WhScAcctclass))

                        tmp.ScScPer = COMP3ToVar( _
                           New String(sHPInt.ScScPer), 3, 4)
                        tmp.ScScAcctclass = HPStrToVBStr( _
                            New String(sHPInt.ScScAcctclass))

                        tmp.SkScPer = COMP3ToVar( _
                       New String(sHPInt.SkScPer), 3, 4)
                        tmp.SkScAcctclass = HPStrToVBStr( _
                            New String(sHPInt.SkScAcctclass))

                        tmp.CreditAmt = HPUnsignedNumToVar( _
                         New String(sHPInt.CreditAmt), 0)
                        tmp.CancelAmt = HPUnsignedNumToVar( _
                           New String(sHPInt.CancelAmt), 0)

                        tmp.Status = HPStrToVBStr( _
                          New String(sHPInt.Status))

                        ' HP dates are COMP values in 4-byte fields, unlike the 8-character
                        ' unsigned dates of the QDBI layout.
                        tmp.DateAdded = COMPToVBDate( _
                           New String(sHPInt.DateAdded))
                        tmp.DateChged = COMPToVBDate( _
                           New String(sHPInt.DateChged))
                        tmp.OprIdAdd = HPStrToVBStr( _
                               New String(sHPInt.OprIdAdd))
                        tmp.OprIdChg = HPStrToVBStr( _
                               New String(sHPInt.OprIdChg))
                        ' TimeStamp is read as a COMP value with 0 decimals and then narrowed to
                        ' Integer.
                        tmp.TimeStamp = CType(COMPToVar( _
                                   New String(sHPInt.TimeStamp), 0), Integer)
                        ' RfuData is read only in this branch, matching AsString, which writes it
                        ' only for the HP layout.
                        tmp.RfuData = HPStrToVBStr( _
                               New String(sHPInt.RfuData))
                End Select
                Return tmp
            Catch ex As Exception

                ' Same report-then-throw pattern as the other methods. Callers such as
                ' StringToObject receive an ApplicationException whose message carries the
                ' original message and stack trace.
                MsgBox("Error in Public FromString.  " & _
                    "Class>STRSYS and structure>" & _
                    "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
                    ex.StackTrace.ToString)
                Throw New System.ApplicationException( _
               "Error in Public FromString.  " & _
               "Class>STRSYS and structure>" & _
               "ISSUE_ITEM.  message>" & ex.Message.ToString & "<stacktrace>" & _
              ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Formats this instance through AsString. The obj argument is not read, so the result
        ''' always comes from Me's fields.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses through FromString. The returned ISSUE_ITEM is a structure, so handing it back as
        ''' the interface boxes a copy. Me changes only in sQDBIInt or sHPInt.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function
    End Structure

#End Region

End Class
