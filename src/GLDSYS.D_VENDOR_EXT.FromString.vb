' Rebuilds a vendor-extension record from one flat string, picking the decoding by a format name.
' FromString first parses the string into one of two raw layouts held in this structure's fields,
' sQDBIInt for "QDBI" and sHPInt for anything else. It then copies each raw field into a new
' D_VENDOR_EXT, converting text, numeric and COMP fields to .NET values and spreading the numbered
' fields (_1, _2, ...) into zero-based arrays. StringToObject and ObjectToString expose this
' parsing, and the AsString formatting, through the IMasterfileRetriever interface, so a generic
' masterfile reader can handle this record without knowing its layout.
#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " Imports "

Imports System
Imports LorroZo.QSSNETBase
Imports LorroZo.QSSNETShared

#End Region

Partial Public Class GLDSYS

    Partial Public Structure D_VENDOR_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Structure Data "

#End Region

#Region " Flat Structures "

#End Region

#Region " From String "

        ''' <summary>
        ''' Given a String, will translate its data into this structure 
        ''' </summary>
        ''' <param name="str">String data to be translated</param>
        ''' <param name="DataFormatString"> A string indicating how the structure data 
        ''' is to be embedded in the string.</param>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) _
            As D_VENDOR_EXT

            ' Any failure in parsing or conversion, including an index past the end of one of the
            ' arrays below, ends in the Catch block, so callers only ever see an
            ' ApplicationException from this method.
            Try
                ' The record is built in a fresh structure rather than in Me, so the caller must
                ' use the returned value. The indexed writes below also depend on this constructor
                ' allocating the arrays, for example VeeContactPhone needs at least 18 slots and
                ' VeeAddtlCategory at least 9.
                Dim oTempStruct As New D_VENDOR_EXT(Nothing)

                ' Matching ignores case and surrounding blanks, for example "  qdbi " becomes "
                ' QDBI " after UCase and "QDBI" after Trim, so it takes the first branch.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed raw layout is stored back into this instance's sQDBIInt
                        ' field, not a local, so calling FromString also overwrites that field on
                        ' the value it is called on.
                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The two-digit numeric field goes through DeflateString with width 2 and
                        ' fill "0" in this branch only, while the HP branch passes it through
                        ' HPStrToVBStr like plain text.
                        oTempStruct.VeeDist = QSSHPNET.DeflateString(New String(sQDBIInt.VeeDist), 2, "0", True) ' 9(2) DISPLAY 
                        ' Each raw field is turned into a String with New String and then passed
                        ' through HPStrToVBStr before being stored, and the remaining text fields
                        ' in this branch follow the same pattern.
                        oTempStruct.VeeNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeNo)) ' X(12) DISPLAY 
                        oTempStruct.VeeDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.VeeDist), 2, "0", True) ' 9(2) DISPLAY 
                        oTempStruct.VeeBankTrType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeBankTrType)) ' 9 DISPLAY 
                        oTempStruct.VeeBankAbaNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeBankAbaNo)) ' X(15) DISPLAY 
                        oTempStruct.VeeBankAcctNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeBankAcctNo)) ' X(20) DISPLAY 
                        oTempStruct.VeeBankRfuFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeBankRfuFlag)) ' 9 DISPLAY 

                        ' Numbered raw fields map to zero-based array slots, so _1 goes to index 0
                        ' and _3 to index 2, and the three name, title and department sets share
                        ' that numbering.
                        oTempStruct.VeeContactName(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactName_1)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactName(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactName_2)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactName(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactName_3)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactTitle(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactTitle_1)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactTitle(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactTitle_2)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactTitle(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactTitle_3)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactDept(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactDept_1)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactDept(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactDept_2)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactDept(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactDept_3)) ' X(60) DISPLAY 

                        ' The eighteen phone fields fill indexes 0 to 17, for example
                        ' VeeContactPhone_18 lands in VeeContactPhone(17), so the target array
                        ' must hold at least 18 entries.
                        oTempStruct.VeeContactPhone(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_1)) ' X(20) DISPLAY 

                        oTempStruct.VeeContactPhone(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_2)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_3)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_4)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_5)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_6)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_7)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_8)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_9)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_10)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_11)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_12)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_13)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_14)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_15)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_16)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_17)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactPhone(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactPhone_18)) ' X(20) DISPLAY 
                        oTempStruct.VeeContactEmail(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactEmail_1)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactEmail(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactEmail_2)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactEmail(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactEmail_3)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactWebPage(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactWebPage_1)) ' X(60) DISPLAY 
                        oTempStruct.VeeContactWebPage(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactWebPage_2)) ' X(60) DISPLAY
                        oTempStruct.VeeContactWebPage(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactWebPage_3)) ' X(60) DISPLAY
                        ' The twelve single-character flags fill indexes 0 to 11 in the same order
                        ' as their numbered raw fields.
                        oTempStruct.VeeContactRfuFlag(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_1)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_2)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_3)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_4)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_5)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_6)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_7)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_8)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_9)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_10)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_11)) ' X DISPLAY 
                        oTempStruct.VeeContactRfuFlag(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeContactRfuFlag_12)) ' X DISPLAY 
                        oTempStruct.VeeRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeRfu)) ' X(10) DISPLAY 
                        ' In the QDBI layout the 9(8) COMP audit date is read with the
                        ' unsigned-number date converter, whereas the HP branch uses COMPToVBDate
                        ' on the same field.
                        oTempStruct.VeeAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.VeeAuditDate)) ' 9(8) COMP 
                        oTempStruct.VeeAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAuditId)) ' X(6) DISPLAY 
                        ' The 0 passed to the converter matches the picture clause, which has no
                        ' decimal places. CInt then narrows the result to Integer, and a value
                        ' outside the Integer range would throw and end in the Catch block.
                        oTempStruct.VeeAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.VeeAuditTime), 0)) ' S9(6) COMP 
                        ' The nine category fields fill indexes 0 to 8, so VeeAddtlCategory needs
                        ' at least nine slots.
                        oTempStruct.VeeAddtlCategory(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_1)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_2)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_3)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_4)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_5)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_6)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_7)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_8)) ' X(15) DISPLAY 
                        oTempStruct.VeeAddtlCategory(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VeeAddtlCategory_9)) ' X(15) DISPLAY
                    ' Every other format name, after trimming and upper-casing, is decoded with
                    ' the HP layout, so an unknown name does not raise an error and is silently
                    ' treated as HP.
                    Case Else
                        ' As in the QDBI branch, the parsed raw record is kept in this instance's
                        ' sHPInt field before its values are copied out.
                        sHPInt = sHPInt.FromString(str)

                        ' In this branch the numeric district fields are converted as plain text
                        ' with HPStrToVBStr, with no DeflateString step, and each takes its value
                        ' from its own raw field.
                        oTempStruct.VeeDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeDist))
                        oTempStruct.VeeNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeNo))
                        oTempStruct.VeeDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeDiNo))
                        oTempStruct.VeeBankTrType = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeBankTrType))
                        oTempStruct.VeeBankAbaNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeBankAbaNo))
                        oTempStruct.VeeBankAcctNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeBankAcctNo))
                        oTempStruct.VeeBankRfuFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeBankRfuFlag))

                        ' The array fields use the same _n to index n-1 mapping as the QDBI
                        ' branch, so both layouts produce records with the same array positions.
                        oTempStruct.VeeContactName(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactName_1))
                        oTempStruct.VeeContactName(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactName_2))
                        oTempStruct.VeeContactName(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactName_3))
                        oTempStruct.VeeContactTitle(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactTitle_1))
                        oTempStruct.VeeContactTitle(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactTitle_2))
                        oTempStruct.VeeContactTitle(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactTitle_3))
                        oTempStruct.VeeContactDept(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactDept_1))
                        oTempStruct.VeeContactDept(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactDept_2))
                        oTempStruct.VeeContactDept(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactDept_3))

                        ' Phones again fill slots 0 through 17 from the numbered raw fields, in
                        ' the same order as the QDBI branch.
                        oTempStruct.VeeContactPhone(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_1))

                        oTempStruct.VeeContactPhone(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_2))
                        oTempStruct.VeeContactPhone(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_3))
                        oTempStruct.VeeContactPhone(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_4))
                        oTempStruct.VeeContactPhone(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_5))
                        oTempStruct.VeeContactPhone(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_6))
                        oTempStruct.VeeContactPhone(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_7))
                        oTempStruct.VeeContactPhone(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_8))
                        oTempStruct.VeeContactPhone(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_9))
                        oTempStruct.VeeContactPhone(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_10))
                        oTempStruct.VeeContactPhone(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_11))
                        oTempStruct.VeeContactPhone(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_12))
                        oTempStruct.VeeContactPhone(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_13))
                        oTempStruct.VeeContactPhone(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_14))
                        oTempStruct.VeeContactPhone(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_15))
                        oTempStruct.VeeContactPhone(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_16))
                        oTempStruct.VeeContactPhone(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_17))
                        oTempStruct.VeeContactPhone(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactPhone_18))

                        oTempStruct.VeeContactEmail(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactEmail_1))
                        oTempStruct.VeeContactEmail(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactEmail_2))
                        oTempStruct.VeeContactEmail(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactEmail_3))

                        oTempStruct.VeeContactWebPage(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactWebPage_1))
                        oTempStruct.VeeContactWebPage(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactWebPage_2))
                        oTempStruct.VeeContactWebPage(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactWebPage_3))

                        oTempStruct.VeeContactRfuFlag(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_1))
                        oTempStruct.VeeContactRfuFlag(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_2))
                        oTempStruct.VeeContactRfuFlag(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_3))
                        oTempStruct.VeeContactRfuFlag(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_4))
                        oTempStruct.VeeContactRfuFlag(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_5))
                        oTempStruct.VeeContactRfuFlag(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_6))
                        oTempStruct.VeeContactRfuFlag(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_7))
                        oTempStruct.VeeContactRfuFlag(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_8))
                        oTempStruct.VeeContactRfuFlag(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_9))
                        oTempStruct.VeeContactRfuFlag(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_10))
                        oTempStruct.VeeContactRfuFlag(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_11))
                        oTempStruct.VeeContactRfuFlag(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeContactRfuFlag_12))

                        oTempStruct.VeeRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeRfu)) ' X(10) DISPLAY 
                        ' Here the 9(8) COMP date is decoded with COMPToVBDate, which is the
                        ' binary-field counterpart of the unsigned-number converter used for QDBI.
                        oTempStruct.VeeAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.VeeAuditDate)) ' 9(8) COMP 
                        oTempStruct.VeeAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAuditId)) ' X(6) DISPLAY 
                        ' The audit time goes through COMPToVar with 0 decimals and is then
                        ' narrowed by CInt, mirroring the QDBI branch but using the COMP decoder.
                        oTempStruct.VeeAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.VeeAuditTime), 0)) ' S9(6) COMP 

                        ' The nine additional categories fill array slots 0 to 8, as in the QDBI
                        ' branch.
                        oTempStruct.VeeAddtlCategory(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_1))
                        oTempStruct.VeeAddtlCategory(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_2))
                        oTempStruct.VeeAddtlCategory(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_3))
                        oTempStruct.VeeAddtlCategory(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_4))
                        oTempStruct.VeeAddtlCategory(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_5))
                        oTempStruct.VeeAddtlCategory(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_6))
                        oTempStruct.VeeAddtlCategory(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_7))
                        oTempStruct.VeeAddtlCategory(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_8))
                        oTempStruct.VeeAddtlCategory(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.VeeAddtlCategory_9))
                End Select

                ' The structure is returned by value, so later changes to the caller's copy do not
                ' affect the buffers kept in sQDBIInt or sHPInt.
                Return oTempStruct
            Catch ex As Exception
                ' The message box shows the error text and stack trace and blocks until the user
                ' dismisses it. Only then does the method go on to throw.
                MsgBox("Error in Public FromString.  Class>" & "GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new exception carries the same text but does not attach ex as
                ' InnerException, so the original exception type is available to callers only as
                ' part of the message string.
                Throw New ApplicationException("Error in Public FromString.  Class>" & "GLDSYS and structure>D_VENDOR_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

#End Region

#Region "IMasterfileRetriever Interface"

        ''' <summary>
        ''' The obj argument is not read; the string always comes from this instance through
        ''' AsString with the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' The returned D_VENDOR_EXT is boxed into the interface type, so callers must cast it back
        ''' to the structure to read its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' This goes through FromString, so it changes this instance's raw buffer field in the
            ' same way and also ends in an ApplicationException when parsing fails.
            Return FromString(str, DataFormatString)
        End Function

#End Region

    End Structure

End Class
