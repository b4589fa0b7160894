Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class STRSYS

    Partial Public Structure STORES_SYSTEM
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Builds a STORES_SYSTEM from one raw record in two steps. First, str is split into a
        ''' layout structure chosen by DataFormatString. Then each raw character field is turned
        ''' into a string with New String and passed to a decoding routine. The decoded value is
        ''' stored in the matching field of RetInt. Any failure in either step goes to the Catch
        ''' block, where it is shown and rethrown.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STORES_SYSTEM
            ' The Try covers the whole body, so a caller never receives a half-filled record.
            ' Either every field was assigned and RetInt is returned, or the Catch runs and
            ' throws.
            Try
                ' FromString fills a new value and returns it, and Me is not changed. Callers must
                ' use the return value.
                Dim RetInt As New STORES_SYSTEM(Nothing)


                ' The format name is matched after trimming and upper-casing, so "qdbi " selects
                ' QDBI. Every other value, blank included, falls through to the HP layout.
                Select Case Trim$(UCase(DataFormatString))
                    ' Only the exact text QDBI, after normalising, selects this branch. Any other
                    ' spelling, such as "QDB", is parsed with the HP layout rather than rejected.
                    Case "QDBI"
                        ' The QDBI layout structure parses str first. Every read in the With block
                        ' below comes from the fields of this single parse result.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With sQDBIInt
                            ' Only the QDBI branch runs DiNo through DeflateString with width 2
                            ' and fill "0". The HP branch uses plain HPStrToVBStr, so the two
                            ' layouts do not decode DiNo the same way.
                            RetInt.DiNo = DeflateString(New String(.DiNo), 2, "0", True)
                            ' WhNo is decoded as plain text in both branches, unlike DiNo and YrNo
                            ' just around it.
                            RetInt.WhNo = HPStrToVBStr(New String(.WhNo))
                            ' The year field gets its own QDBI routine with "XX" as a second
                            ' argument. The HP branch reads the same field with plain HPStrToVBStr
                            ' and passes no such argument.
                            RetInt.YrNo = QDBIYearToVBStr(New String(.YrNo), "XX")
                            ' Scale 4 is passed to the signed decoder, and RestockFee uses the
                            ' same value. If the decoded value cannot convert to Double, CType
                            ' throws and the Catch reports the failure.
                            RetInt.DefaultTax = CType(QDBISignedNumToVar(New String(.DefaultTax), 4), Double)
                            ' Option Strict Off lets this result convert to Double implicitly,
                            ' unlike the explicit CType on the neighbouring rate lines.
                            RetInt.SurchgPer = QDBISignedNumToVar(New String(.SurchgPer), 4)
                            ' From here down to SkObject, each text and flag line matches the HP
                            ' branch in both order and routine. Keeping the two lists aligned
                            ' makes it easy to see where the branches differ.
                            RetInt.AddSurcharge = HPStrToVBStr(New String(.AddSurcharge))
                            RetInt.GenPoRec = HPStrToVBStr(New String(.GenPoRec))
                            RetInt.PoFu = HPStrToVBStr(New String(.PoFu))
                            RetInt.PoOb = HPStrToVBStr(New String(.PoOb))
                            RetInt.PrintPo = HPStrToVBStr(New String(.PrintPo))
                            RetInt.UsingFin = HPStrToVBStr(New String(.UsingFin))
                            RetInt.OneAcct = HPStrToVBStr(New String(.OneAcct))
                            RetInt.EditSc = HPStrToVBStr(New String(.EditSc))
                            RetInt.EditWh = HPStrToVBStr(New String(.EditWh))
                            RetInt.EditWl = HPStrToVBStr(New String(.EditWl))
                            RetInt.LevelRestrict = HPStrToVBStr(New String(.LevelRestrict))
                            RetInt.Level1Flag = HPStrToVBStr(New String(.Level1Flag))
                            RetInt.Level2Flag = HPStrToVBStr(New String(.Level2Flag))
                            RetInt.Level3Flag = HPStrToVBStr(New String(.Level3Flag))
                            RetInt.Rfu = HPStrToVBStr(New String(.Rfu))
                            ' The seven account-class fields are each 40 characters wide in the HP
                            ' layout and are decoded as text in both branches.
                            RetInt.WhScAcctclass = HPStrToVBStr(New String(.WhScAcctclass))
                            RetInt.WhRvAcctclass = HPStrToVBStr(New String(.WhRvAcctclass))
                            RetInt.WhRfAcctclass = HPStrToVBStr(New String(.WhRfAcctclass))
                            RetInt.ScScAcctclass = HPStrToVBStr(New String(.ScScAcctclass))
                            RetInt.ScRfAcctclass = HPStrToVBStr(New String(.ScRfAcctclass))
                            RetInt.SkScAcctclass = HPStrToVBStr(New String(.SkScAcctclass))
                            RetInt.SkRfAcctclass = HPStrToVBStr(New String(.SkRfAcctclass))
                            RetInt.AdjObject = HPStrToVBStr(New String(.AdjObject))
                            RetInt.RecObject = HPStrToVBStr(New String(.RecObject))
                            RetInt.SkObject = HPStrToVBStr(New String(.SkObject))
                            ' RestockFee follows the same pattern as DefaultTax: the signed
                            ' decoder with scale 4, then an explicit Double conversion.
                            RetInt.RestockFee = CType(QDBISignedNumToVar(New String(.RestockFee), 4), Double)
                            RetInt.RestockFeeInd = HPStrToVBStr(New String(.RestockFeeInd))
                            ' IssExtDays is 4 characters wide in the HP layout, yet both branches
                            ' read it through the text routine, not a numeric one.
                            RetInt.IssExtDays = HPStrToVBStr(New String(.IssExtDays))
                            RetInt.DateFlag = HPStrToVBStr(New String(.DateFlag))
                            ' Both layouts decode the twelve date controls the same way, from
                            ' 2-character fields. Indices 0 to 11 are written, so DateControl must
                            ' already hold twelve elements when New STORES_SYSTEM(Nothing)
                            ' returns, or these assignments throw.
                            RetInt.DateControl(0) = CType(HPUnsignedNumToVar(New String(.DateControl_1), 0), Integer)
                            ' The layout numbers its date fields from 1, while the array index
                            ' starts at 0. DateControl_n therefore lands in DateControl(n - 1);
                            ' for example, DateControl_2 goes to index 1.
                            RetInt.DateControl(1) = CType(HPUnsignedNumToVar(New String(.DateControl_2), 0), Integer)
                            RetInt.DateControl(2) = CType(HPUnsignedNumToVar(New String(.DateControl_3), 0), Integer)
                            RetInt.DateControl(3) = CType(HPUnsignedNumToVar(New String(.DateControl_4), 0), Integer)
                            RetInt.DateControl(4) = CType(HPUnsignedNumToVar(New String(.DateControl_5), 0), Integer)
                            RetInt.DateControl(5) = CType(HPUnsignedNumToVar(New String(.DateControl_6), 0), Integer)
                            RetInt.DateControl(6) = CType(HPUnsignedNumToVar(New String(.DateControl_7), 0), Integer)
                            RetInt.DateControl(7) = CType(HPUnsignedNumToVar(New String(.DateControl_8), 0), Integer)
                            RetInt.DateControl(8) = CType(HPUnsignedNumToVar(New String(.DateControl_9), 0), Integer)
                            RetInt.DateControl(9) = CType(HPUnsignedNumToVar(New String(.DateControl_10), 0), Integer)
                            RetInt.DateControl(10) = CType(HPUnsignedNumToVar(New String(.DateControl_11), 0), Integer)
                            RetInt.DateControl(11) = CType(HPUnsignedNumToVar(New String(.DateControl_12), 0), Integer)
                            RetInt.GlMode = HPStrToVBStr(New String(.GlMode))
                            ' In the QDBI branch the two dates go through the HP unsigned date
                            ' routine. The HP branch uses COMPToVBDate for the same fields.
                            RetInt.DateAdded = HPUnsignedNumToVBDate(New String(.DateAdded))
                            RetInt.DateChged = HPUnsignedNumToVBDate(New String(.DateChged))
                            RetInt.OprIdAdd = HPStrToVBStr(New String(.OprIdAdd))
                            RetInt.OprIdChg = HPStrToVBStr(New String(.OprIdChg))
                            ' The decoder is given 0 decimals, and its result is narrowed to
                            ' Integer by CType. A value outside the Integer range would throw
                            ' OverflowException, which ends up in the Catch.
                            RetInt.TimeStamp = CType(HPUnsignedNumToVar(New String(.TimeStamp), 0), Integer)
                            ' The four offset and asset accounts are text, 40 characters each in
                            ' the HP layout, and they close the record in both branches.
                            RetInt.AdjOffsetAcct = HPStrToVBStr(New String(.AdjOffsetAcct))
                            RetInt.RecOffsetAcct = HPStrToVBStr(New String(.RecOffsetAcct))
                            RetInt.SkOffsetAcct = HPStrToVBStr(New String(.SkOffsetAcct))
                            RetInt.AssetAcct = HPStrToVBStr(New String(.AssetAcct))
                        End With
                    ' Every format name other than QDBI reaches this branch, so the HP layout is
                    ' the default.
                    Case Else

                        ' The HP layout structure parses str. The field widths it reads are the
                        ' SizeConst values declared in HPStruct below.
                        sHPInt = sHPInt.FromString(str)
                        With sHPInt
                            ' Here DiNo is copied as text with no padding step, whereas the QDBI
                            ' branch runs it through DeflateString.
                            RetInt.DiNo = HPStrToVBStr(New String(.DiNo))
                            RetInt.WhNo = HPStrToVBStr(New String(.WhNo))
                            ' YrNo is decoded as plain text, with no year routine and no "XX"
                            ' argument as in the QDBI branch.
                            RetInt.YrNo = HPStrToVBStr(New String(.YrNo))
                            ' Four characters of COMP-3 packed decimal hold eight nibbles, which
                            ' is seven digits plus a sign. The 3 and 4 passed here add up to those
                            ' seven digits. RestockFee and SurchgPer use the same 4-character
                            ' shape.
                            RetInt.DefaultTax = CType(COMP3ToVar(New String(.DefaultTax), 3, 4), Double)
                            ' Here SurchgPer gets the same explicit Double conversion as
                            ' DefaultTax. The QDBI branch relies on an implicit conversion for
                            ' this field instead.
                            RetInt.SurchgPer = CType(COMP3ToVar(New String(.SurchgPer), 3, 4), Double)
                            RetInt.AddSurcharge = HPStrToVBStr(New String(.AddSurcharge))
                            RetInt.GenPoRec = HPStrToVBStr(New String(.GenPoRec))
                            RetInt.PoFu = HPStrToVBStr(New String(.PoFu))
                            RetInt.PoOb = HPStrToVBStr(New String(.PoOb))
                            RetInt.PrintPo = HPStrToVBStr(New String(.PrintPo))
                            RetInt.UsingFin = HPStrToVBStr(New String(.UsingFin))
                            RetInt.OneAcct = HPStrToVBStr(New String(.OneAcct))
                            RetInt.EditSc = HPStrToVBStr(New String(.EditSc))
                            RetInt.EditWh = HPStrToVBStr(New String(.EditWh))
                            RetInt.EditWl = HPStrToVBStr(New String(.EditWl))
                            RetInt.LevelRestrict = HPStrToVBStr(New String(.LevelRestrict))
                            RetInt.Level1Flag = HPStrToVBStr(New String(.Level1Flag))
                            RetInt.Level2Flag = HPStrToVBStr(New String(.Level2Flag))
                            RetInt.Level3Flag = HPStrToVBStr(New String(.Level3Flag))
                            RetInt.Rfu = HPStrToVBStr(New String(.Rfu))
                            RetInt.WhScAcctclass = HPStrToVBStr(New String(.WhScAcctclass))
                            RetInt.WhRvAcctclass = HPStrToVBStr(New String(.WhRvAcctclass))
                            RetInt.WhRfAcctclass = HPStrToVBStr(New String(.WhRfAcctclass))
                            RetInt.ScScAcctclass = HPStrToVBStr(New String(.ScScAcctclass))
                            RetInt.ScRfAcctclass = HPStrToVBStr(New String(.ScRfAcctclass))
                            RetInt.SkScAcctclass = HPStrToVBStr(New String(.SkScAcctclass))
                            RetInt.SkRfAcctclass = HPStrToVBStr(New String(.SkRfAcctclass))
                            RetInt.AdjObject = HPStrToVBStr(New String(.AdjObject))
                            RetInt.RecObject = HPStrToVBStr(New String(.RecObject))
                            RetInt.SkObject = HPStrToVBStr(New String(.SkObject))
                            ' RestockFee is 4 characters wide, like DefaultTax and SurchgPer, and
                            ' is decoded with the same 3 and 4 arguments.
                            RetInt.RestockFee = CType(COMP3ToVar(New String(.RestockFee), 3, 4), Double)
                            RetInt.RestockFeeInd = HPStrToVBStr(New String(.RestockFeeInd))
                            RetInt.IssExtDays = HPStrToVBStr(New String(.IssExtDays))
                            RetInt.DateFlag = HPStrToVBStr(New String(.DateFlag))
                            ' The mapping is the same as in the QDBI branch: DateControl_1 to
                            ' DateControl_12 fill indices 0 to 11. For example, DateControl_12
                            ' lands in DateControl(11).
                            RetInt.DateControl(0) = CType(HPUnsignedNumToVar(New String(.DateControl_1), 0), Integer)
                            RetInt.DateControl(1) = CType(HPUnsignedNumToVar(New String(.DateControl_2), 0), Integer)
                            RetInt.DateControl(2) = CType(HPUnsignedNumToVar(New String(.DateControl_3), 0), Integer)
                            RetInt.DateControl(3) = CType(HPUnsignedNumToVar(New String(.DateControl_4), 0), Integer)
                            RetInt.DateControl(4) = CType(HPUnsignedNumToVar(New String(.DateControl_5), 0), Integer)
                            RetInt.DateControl(5) = CType(HPUnsignedNumToVar(New String(.DateControl_6), 0), Integer)
                            RetInt.DateControl(6) = CType(HPUnsignedNumToVar(New String(.DateControl_7), 0), Integer)
                            RetInt.DateControl(7) = CType(HPUnsignedNumToVar(New String(.DateControl_8), 0), Integer)
                            RetInt.DateControl(8) = CType(HPUnsignedNumToVar(New String(.DateControl_9), 0), Integer)
                            RetInt.DateControl(9) = CType(HPUnsignedNumToVar(New String(.DateControl_10), 0), Integer)
                            RetInt.DateControl(10) = CType(HPUnsignedNumToVar(New String(.DateControl_11), 0), Integer)
                            RetInt.DateControl(11) = CType(HPUnsignedNumToVar(New String(.DateControl_12), 0), Integer)
                            RetInt.GlMode = HPStrToVBStr(New String(.GlMode))
                            ' DiNo, YrNo, the three rates, DateAdded, DateChged and TimeStamp are
                            ' the only fields decoded differently in the two layouts. Here they
                            ' are read with the COMP routines, while the QDBI branch reads them
                            ' with the HP unsigned routines.
                            RetInt.DateAdded = COMPToVBDate(New String(.DateAdded))
                            ' DateChged uses the same date routine as DateAdded. Both are
                            ' 4-character fields, at offsets 412 and 416.
                            RetInt.DateChged = COMPToVBDate(New String(.DateChged))
                            RetInt.OprIdAdd = HPStrToVBStr(New String(.OprIdAdd))
                            RetInt.OprIdChg = HPStrToVBStr(New String(.OprIdChg))
                            ' TimeStamp is decoded with 0 decimals and narrowed to Integer. A
                            ' decoded value outside the Integer range throws OverflowException and
                            ' goes to the Catch.
                            RetInt.TimeStamp = CType(COMPToVar(New String(.TimeStamp), 0), Integer)
                            RetInt.AdjOffsetAcct = HPStrToVBStr(New String(.AdjOffsetAcct))
                            RetInt.RecOffsetAcct = HPStrToVBStr(New String(.RecOffsetAcct))
                            RetInt.SkOffsetAcct = HPStrToVBStr(New String(.SkOffsetAcct))
                            ' AssetAcct is the last field in the HP layout and occupies characters
                            ' 552 to 591.
                            RetInt.AssetAcct = HPStrToVBStr(New String(.AssetAcct))
                        End With
                End Select

                ' STORES_SYSTEM is a structure, so the caller receives a copy of RetInt.
                Return RetInt
            Catch ex As Exception
                ' The dialog blocks until it is dismissed. The exception thrown next carries the
                ' original message and stack trace only as text, with no InnerException.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception is an ApplicationException whatever was caught. Callers
                ' therefore cannot tell, for example, a cast failure from an overflow by exception
                ' type, only by the message text.
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STORES_SYSTEM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try
        End Function

        ''' <summary>
        ''' The text is produced from this instance's fields by AsString, in the requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is never read. Passing a different record still serialises Me, and
            ' DataFormatString is forwarded to AsString unchanged.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new, boxed STORES_SYSTEM parsed from str. This instance keeps its current
        ''' field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Converting the returned structure to the interface copies it into a box. Later
            ' changes made through the returned reference reach neither Me nor the value
            ' FromString built.
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Field order and the SizeConst widths define the HP record. The widths sum to 592
            ''' characters and offsets accumulate: WhScAcctclass starts at character 70
            ''' (zero-based), after 70 characters of codes, rates, flags and Rfu. Changing any width
            ''' or the order shifts every later field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            ''' <summary>
            ''' WhNo occupies characters 2 to 3, right after the 2-character DiNo at 0 to 1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            ''' <summary>
            ''' DefaultTax occupies characters 6 to 9, and SurchgPer follows at 10 to 13. These are
            ''' the first 4-character fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DefaultTax() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SurchgPer() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AddSurcharge() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GenPoRec() As Char
            ''' <summary>
            ''' PoFu and PoOb are 8 characters each and occupy characters 18 to 33.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PoFu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PoOb() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrintPo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend UsingFin() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend OneAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EditSc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EditWh() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EditWl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LevelRestrict() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Level1Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Level2Flag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Level3Flag() As Char
            ''' <summary>
            ''' Rfu is 16 characters, at offsets 54 to 69. It is the last field before the account
            ''' classes, which is why WhScAcctclass starts at 70.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Rfu() As Char
            ''' <summary>
            ''' The seven 40-character account-class fields together take 280 characters, offsets 70
            ''' to 349. Widening one shifts every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend WhScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend WhRvAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend WhRfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend ScScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend ScRfAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend SkScAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend SkRfAcctclass() As Char
            ''' <summary>
            ''' The three 8-character object fields occupy offsets 350 to 373.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AdjObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RecObject() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SkObject() As Char
            ''' <summary>
            ''' RestockFee is at offsets 374 to 377, and RestockFeeInd follows at 378 to 379.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RestockFee() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RestockFeeInd() As Char
            ''' <summary>
            ''' IssExtDays is 4 characters, at offsets 380 to 383.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IssExtDays() As Char
            ''' <summary>
            ''' DateFlag is written with As Char() instead of a trailing () on the name. The two
            ''' forms declare the same array type, and the 2-character width still applies, so it
            ''' sits at 384 to 385.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateFlag As Char()
            ''' <summary>
            ''' The twelve date controls are 2 characters each and take 24 characters, offsets 386
            ''' to 409. DateControl_12 is at 408 to 409.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DateControl_12() As Char
            ''' <summary>
            ''' GlMode is at offsets 410 to 411, directly after the date controls.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend GlMode() As Char
            ''' <summary>
            ''' DateAdded is at 412 to 415 and DateChged at 416 to 419. Both are read in FromString
            ''' through COMPToVBDate.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char
            ''' <summary>
            ''' The two operator ids are 4 characters each, at offsets 420 to 427.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg() As Char
            ''' <summary>
            ''' TimeStamp is at offsets 428 to 431 and is the last numeric field in the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
            ''' <summary>
            ''' The four 40-character account fields take the final 160 characters, offsets 432 to
            ''' 591.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend AdjOffsetAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend RecOffsetAcct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend SkOffsetAcct() As Char
            ''' <summary>
            ''' AssetAcct ends at offset 591, which brings the total to the 592 characters the
            ''' record width depends on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend AssetAcct() As Char

        End Structure

    End Structure 'STORES_SYSTEM

End Class
