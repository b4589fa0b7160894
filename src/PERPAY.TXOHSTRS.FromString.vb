Partial Public Class PERPAY

    Partial Public Structure TXOHSTRS
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new record from the text buffer. The instance this is called on is
        ''' never read or changed, so callers must use the return value. Any conversion failure ends
        ''' in the Catch, and no partly filled record is returned.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXOHSTRS
            ' The method works in two steps inside one Try. The text is first parsed into a layout
            ' structure held in a shared field, and then each field of that structure is converted
            ' into the matching member of a fresh TXOHSTRS. Both branches share this single
            ' handler, so the error text says only that FromString failed. It does not say which
            ' layout or which field conversion raised the error, and the embedded message and
            ' stack trace are the only way to tell.
            Try
                ' The assignments below use indexes 0 to 11 on six arrays, so this constructor
                ' must leave each array with at least twelve slots, as ArraySize(11) declares.
                Dim NewTxohstrs As New TXOHSTRS(Nothing)
                ' Only a format string of QDBI, in any letter case and with surrounding spaces
                ' ignored, selects the QDBI layout. Every other value, including an empty one, is
                ' read with the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    ' The match is exact after trimming and upper-casing. A value such as "QDBI2"
                    ' or "Q DBI" does not select this branch and is read with the HP layout
                    ' instead, with no error raised for the unexpected name.
                    Case "QDBI"
                        ' The parsed copy is stored back in the shared field before any field is
                        ' read. A malformed buffer fails here and goes to the Catch.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In the QDBI layout, dates and rates are read as unsigned numbers. Text
                        ' fields use the same converter as the HP layout.
                        NewTxohstrs.TxohstrsEffDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxohstrsEffDate)
                        ' The audit date goes through the same unsigned-number date converter as
                        ' the effective date, so both dates in a QDBI record share one encoding.
                        ' Changing one call without the other would make the two dates decode
                        ' differently.
                        NewTxohstrs.TxohstrsAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.TxohstrsAuditDate)
                        ' The audit id is converted as text, not as a number, in both layouts, so
                        ' the returned record holds it as a string whatever its stored form.
                        NewTxohstrs.TxohstrsAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAuditId)
                        ' The comment and every month slot of the Ac, Ts and Ic groups below go
                        ' through HPStrToVBStr, the same converter the HP branch uses. Text
                        ' members therefore read the same way from either layout.
                        NewTxohstrs.TxohstrsComment = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsComment)
                        ' Every rate in both layouts is converted with the same 6. If either side
                        ' changes, a rate would read differently depending on the storage format.
                        NewTxohstrs.TxohstrsErRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsErRate, 6)
                        ' The stored fields are numbered 1 to 12 and the arrays start at 0, so
                        ' field N goes to slot N - 1. For example, TxohstrsAc_12 lands in
                        ' TxohstrsAc(11).
                        NewTxohstrs.TxohstrsAc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_1)
                        ' Each Ac slot is copied from its own numbered source field with no loop.
                        ' Adding a thirteenth month would need a new source field, a new line here
                        ' and a larger array.
                        NewTxohstrs.TxohstrsAc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_2)
                        NewTxohstrs.TxohstrsAc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_3)
                        NewTxohstrs.TxohstrsAc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_4)
                        NewTxohstrs.TxohstrsAc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_5)
                        NewTxohstrs.TxohstrsAc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_6)
                        NewTxohstrs.TxohstrsAc(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_7)
                        NewTxohstrs.TxohstrsAc(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_8)
                        NewTxohstrs.TxohstrsAc(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_9)
                        NewTxohstrs.TxohstrsAc(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_10)
                        NewTxohstrs.TxohstrsAc(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_11)
                        NewTxohstrs.TxohstrsAc(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsAc_12)
                        ' The Ts group follows the same numbering rule as Ac: TxohstrsTs_1 fills
                        ' TxohstrsTs(0) and TxohstrsTs_12 fills TxohstrsTs(11).
                        NewTxohstrs.TxohstrsTs(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_1)
                        NewTxohstrs.TxohstrsTs(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_2)
                        NewTxohstrs.TxohstrsTs(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_3)
                        NewTxohstrs.TxohstrsTs(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_4)
                        NewTxohstrs.TxohstrsTs(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_5)
                        NewTxohstrs.TxohstrsTs(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_6)
                        NewTxohstrs.TxohstrsTs(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_7)
                        NewTxohstrs.TxohstrsTs(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_8)
                        NewTxohstrs.TxohstrsTs(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_9)
                        NewTxohstrs.TxohstrsTs(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_10)
                        NewTxohstrs.TxohstrsTs(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_11)
                        NewTxohstrs.TxohstrsTs(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsTs_12)
                        ' Ic is the last text group in this branch. Like Ts it is converted as a
                        ' string, so any numeric meaning is left to whoever reads the record.
                        NewTxohstrs.TxohstrsIc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_1)
                        NewTxohstrs.TxohstrsIc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_2)
                        NewTxohstrs.TxohstrsIc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_3)
                        NewTxohstrs.TxohstrsIc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_4)
                        NewTxohstrs.TxohstrsIc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_5)
                        NewTxohstrs.TxohstrsIc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_6)
                        NewTxohstrs.TxohstrsIc(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_7)
                        NewTxohstrs.TxohstrsIc(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_8)
                        NewTxohstrs.TxohstrsIc(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_9)
                        NewTxohstrs.TxohstrsIc(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_10)
                        NewTxohstrs.TxohstrsIc(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_11)
                        NewTxohstrs.TxohstrsIc(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sQDBIInt.TxohstrsIc_12)
                        ' The employee rates use the unsigned converter with 6, the same pairing
                        ' as TxohstrsErRate above. A stored value therefore reads the same whether
                        ' it sits in the single rate or in a monthly slot.
                        NewTxohstrs.TxohstrsEmpeRate(0) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_1, 6)
                        NewTxohstrs.TxohstrsEmpeRate(1) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_2, 6)
                        NewTxohstrs.TxohstrsEmpeRate(2) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_3, 6)
                        NewTxohstrs.TxohstrsEmpeRate(3) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_4, 6)
                        NewTxohstrs.TxohstrsEmpeRate(4) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_5, 6)
                        NewTxohstrs.TxohstrsEmpeRate(5) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_6, 6)
                        NewTxohstrs.TxohstrsEmpeRate(6) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_7, 6)
                        NewTxohstrs.TxohstrsEmpeRate(7) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_8, 6)
                        NewTxohstrs.TxohstrsEmpeRate(8) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_9, 6)
                        NewTxohstrs.TxohstrsEmpeRate(9) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_10, 6)
                        NewTxohstrs.TxohstrsEmpeRate(10) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_11, 6)
                        NewTxohstrs.TxohstrsEmpeRate(11) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmpeRate_12, 6)
                        ' The employer rates repeat the employee pattern: TxohstrsEmprRate_N goes
                        ' to slot N - 1 through HPUnsignedNumToVar with 6, so TxohstrsEmprRate_1
                        ' fills TxohstrsEmprRate(0).
                        NewTxohstrs.TxohstrsEmprRate(0) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_1, 6)
                        NewTxohstrs.TxohstrsEmprRate(1) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_2, 6)
                        NewTxohstrs.TxohstrsEmprRate(2) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_3, 6)
                        NewTxohstrs.TxohstrsEmprRate(3) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_4, 6)
                        NewTxohstrs.TxohstrsEmprRate(4) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_5, 6)
                        NewTxohstrs.TxohstrsEmprRate(5) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_6, 6)
                        NewTxohstrs.TxohstrsEmprRate(6) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_7, 6)
                        NewTxohstrs.TxohstrsEmprRate(7) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_8, 6)
                        NewTxohstrs.TxohstrsEmprRate(8) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_9, 6)
                        NewTxohstrs.TxohstrsEmprRate(9) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_10, 6)
                        NewTxohstrs.TxohstrsEmprRate(10) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_11, 6)
                        ' The QDBI branch stops after the employer rates. Any member not assigned
                        ' above keeps the value it was given by TXOHSTRS(Nothing).
                        NewTxohstrs.TxohstrsEmprRate(11) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(sQDBIInt.TxohstrsEmprRate_12, 6)
                        ' Visual Basic cases never fall through, so this only ends the QDBI branch
                        ' explicitly.
                        Exit Select
                    ' For the HP layout, HPStruct.FromString pads str with spaces to the
                    ' 238-character record width and reads only that many characters. A short
                    ' buffer therefore parses with blank trailing fields, and a long one has its
                    ' extra characters ignored. For example, a 200-character string leaves
                    ' characters 200 to 237, all inside the BuyRate group, as spaces.
                    Case Else
                        ' The HP layout is parsed into its own shared buffer, separate from the
                        ' QDBI one, so the two formats never overwrite each other's parsed data.
                        sHPInt = sHPInt.FromString(str)
                        ' In the HP layout, dates and rates are read with the COMP converters.
                        ' Text fields use the same converter as the QDBI layout.
                        NewTxohstrs.TxohstrsEffDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.TxohstrsEffDate)
                        ' In the HP record the two dates are the first two 4-character fields, at
                        ' offsets 0 to 3 and 4 to 7, and both are read with COMPToVBDate.
                        NewTxohstrs.TxohstrsAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(sHPInt.TxohstrsAuditDate)
                        ' The audit id occupies offsets 8 to 11 and, as in the QDBI branch, is
                        ' converted as text.
                        NewTxohstrs.TxohstrsAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAuditId)
                        ' The comment is the one 30-character field, at offsets 12 to 41. Every
                        ' later offset in the record depends on this width.
                        NewTxohstrs.TxohstrsComment = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsComment)
                        ' The single employer rate sits at offsets 42 to 45. It is converted with
                        ' COMPToVar and 6, the same call used for all three monthly rate groups
                        ' below.
                        NewTxohstrs.TxohstrsErRate = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsErRate, 6)
                        ' The Ac group spans offsets 46 to 69 at two characters per month, so
                        ' TxohstrsAc_N starts at 46 + 2 × (N - 1). For example, TxohstrsAc_12
                        ' starts at 68, covers 68 and 69, and lands in TxohstrsAc(11).
                        NewTxohstrs.TxohstrsAc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_1)
                        NewTxohstrs.TxohstrsAc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_2)
                        NewTxohstrs.TxohstrsAc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_3)
                        NewTxohstrs.TxohstrsAc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_4)
                        NewTxohstrs.TxohstrsAc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_5)
                        NewTxohstrs.TxohstrsAc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_6)
                        NewTxohstrs.TxohstrsAc(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_7)
                        NewTxohstrs.TxohstrsAc(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_8)
                        NewTxohstrs.TxohstrsAc(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_9)
                        NewTxohstrs.TxohstrsAc(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_10)
                        NewTxohstrs.TxohstrsAc(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_11)
                        NewTxohstrs.TxohstrsAc(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsAc_12)
                        ' Ts fields are one character each at offsets 70 to 81, so TxohstrsTs_N is
                        ' the single character at 69 + N. For example, TxohstrsTs_1 is offset 70
                        ' and goes to TxohstrsTs(0).
                        NewTxohstrs.TxohstrsTs(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_1)
                        NewTxohstrs.TxohstrsTs(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_2)
                        NewTxohstrs.TxohstrsTs(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_3)
                        NewTxohstrs.TxohstrsTs(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_4)
                        NewTxohstrs.TxohstrsTs(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_5)
                        NewTxohstrs.TxohstrsTs(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_6)
                        NewTxohstrs.TxohstrsTs(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_7)
                        NewTxohstrs.TxohstrsTs(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_8)
                        NewTxohstrs.TxohstrsTs(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_9)
                        NewTxohstrs.TxohstrsTs(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_10)
                        NewTxohstrs.TxohstrsTs(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_11)
                        NewTxohstrs.TxohstrsTs(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsTs_12)
                        ' Ic fields follow at offsets 82 to 93, again one character per month, and
                        ' are converted as text like Ts.
                        NewTxohstrs.TxohstrsIc(0) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_1)
                        NewTxohstrs.TxohstrsIc(1) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_2)
                        NewTxohstrs.TxohstrsIc(2) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_3)
                        NewTxohstrs.TxohstrsIc(3) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_4)
                        NewTxohstrs.TxohstrsIc(4) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_5)
                        NewTxohstrs.TxohstrsIc(5) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_6)
                        NewTxohstrs.TxohstrsIc(6) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_7)
                        NewTxohstrs.TxohstrsIc(7) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_8)
                        NewTxohstrs.TxohstrsIc(8) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_9)
                        NewTxohstrs.TxohstrsIc(9) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_10)
                        NewTxohstrs.TxohstrsIc(10) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_11)
                        NewTxohstrs.TxohstrsIc(11) = QSSNETBase.QSSHPNET.HPStrToVBStr(sHPInt.TxohstrsIc_12)
                        ' The employee rates take 4 characters each from offset 94, so
                        ' TxohstrsEmpeRate_N starts at 94 + 4 × (N - 1). For example,
                        ' TxohstrsEmpeRate_12 covers offsets 138 to 141.
                        NewTxohstrs.TxohstrsEmpeRate(0) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_1, 6)
                        NewTxohstrs.TxohstrsEmpeRate(1) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_2, 6)
                        NewTxohstrs.TxohstrsEmpeRate(2) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_3, 6)
                        NewTxohstrs.TxohstrsEmpeRate(3) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_4, 6)
                        NewTxohstrs.TxohstrsEmpeRate(4) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_5, 6)
                        NewTxohstrs.TxohstrsEmpeRate(5) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_6, 6)
                        NewTxohstrs.TxohstrsEmpeRate(6) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_7, 6)
                        NewTxohstrs.TxohstrsEmpeRate(7) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_8, 6)
                        NewTxohstrs.TxohstrsEmpeRate(8) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_9, 6)
                        NewTxohstrs.TxohstrsEmpeRate(9) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_10, 6)
                        NewTxohstrs.TxohstrsEmpeRate(10) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_11, 6)
                        NewTxohstrs.TxohstrsEmpeRate(11) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmpeRate_12, 6)
                        ' The employer rates follow at offsets 142 to 189. TxohstrsEmprRate_1
                        ' starts at 142, directly after the last employee rate, and each slot is
                        ' converted with COMPToVar and 6.
                        NewTxohstrs.TxohstrsEmprRate(0) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_1, 6)
                        NewTxohstrs.TxohstrsEmprRate(1) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_2, 6)
                        NewTxohstrs.TxohstrsEmprRate(2) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_3, 6)
                        NewTxohstrs.TxohstrsEmprRate(3) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_4, 6)
                        NewTxohstrs.TxohstrsEmprRate(4) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_5, 6)
                        NewTxohstrs.TxohstrsEmprRate(5) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_6, 6)
                        NewTxohstrs.TxohstrsEmprRate(6) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_7, 6)
                        NewTxohstrs.TxohstrsEmprRate(7) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_8, 6)
                        NewTxohstrs.TxohstrsEmprRate(8) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_9, 6)
                        NewTxohstrs.TxohstrsEmprRate(9) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_10, 6)
                        NewTxohstrs.TxohstrsEmprRate(10) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_11, 6)
                        NewTxohstrs.TxohstrsEmprRate(11) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsEmprRate_12, 6)
                        ' The BuyRate group is the last in the record, at offsets 190 to 237.
                        ' TxohstrsBuyRate_12 starts at 190 + 4 × 11 = 234 and ends on the 238th
                        ' character, which is why the padded width is 238.
                        NewTxohstrs.TxohstrsBuyRate(0) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_1, 6)
                        NewTxohstrs.TxohstrsBuyRate(1) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_2, 6)
                        NewTxohstrs.TxohstrsBuyRate(2) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_3, 6)
                        NewTxohstrs.TxohstrsBuyRate(3) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_4, 6)
                        NewTxohstrs.TxohstrsBuyRate(4) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_5, 6)
                        NewTxohstrs.TxohstrsBuyRate(5) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_6, 6)
                        NewTxohstrs.TxohstrsBuyRate(6) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_7, 6)
                        NewTxohstrs.TxohstrsBuyRate(7) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_8, 6)
                        NewTxohstrs.TxohstrsBuyRate(8) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_9, 6)
                        NewTxohstrs.TxohstrsBuyRate(9) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_10, 6)
                        NewTxohstrs.TxohstrsBuyRate(10) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_11, 6)
                        ' After this line, each of the twelve slots in all six arrays has been set
                        ' from the parsed HP buffer. Control then leaves the Select to return the
                        ' new record.
                        NewTxohstrs.TxohstrsBuyRate(11) = QSSNETBase.QSSHPNET.COMPToVar(sHPInt.TxohstrsBuyRate_12, 6)
                End Select
                ' The structure is returned by value, so later calls that reuse the shared parse
                ' buffers do not change a record already returned.
                Return NewTxohstrs

            Catch ex As Exception
                ' The message box is shown before the throw, so the caller receives the exception
                ' only after the user dismisses it.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXOHSTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                ' The new exception has no inner exception. Callers see only ApplicationException,
                ' and the original message and stack trace survive only as text.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXOHSTRS.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function

    End Structure

End Class
