Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports LorroZo.DBAccess
Imports LorroZo.TELTANORNetBase.QSSHPNET

Partial Public Class GLDSYS


    ''+sis_005.fd
    ''''' SELECT CS_AR_RECEIPT MASTERFILE RETRIEVER
    '
    ' FD FILENAME: CS_AR_RECEIPT
    ' BUFFER NAME: CS-AR-RECEIPT-RECORD
    ' RECORD NAME: CS-AR-RECEIPT
    ' OS FILE NAME: GLMR_AR_MASTER
    ' INCLUDES: Default
    ' 
    ' RECORD SIZE: 326
    ' RECORDING MODE: V
    '
    ' 01 CS-AR-RECEIPT.
    '    02  CSR-REF-DIST        PIC X(02)                  *> CSR_REF_DIST,     SYS.COLUMNS
    '    02  CSR-REF-YEAR        PIC X(02)                  *> CSR_REF_YEAR,     SYS.COLUMNS
    '    02  CSR-NO              PIC 9(06)                  *> CSR_NO,           SYS.COLUMNS
    '    02  CSR-DI-NO           PIC X(02)                  *> CSR_DI_NO,        SYS.COLUMNS
    '    02  CSR-YR-NO           PIC X(02)                  *> CSR_YR_NO,        SYS.COLUMNS
    '    02  CSR-RCPT-NO         PIC X(20)                  *> CSR_RCPT_NO,      SYS.COLUMNS
    '    02  CSR-SEQ-NO          PIC X(02)                  *> CSR_SEQ_NO,       SYS.COLUMNS
    '    02  CSR-DATE            PIC 9(08)                  *> CSR_DATE,         SYS.COLUMNS
    '    02  CSR-DATE-ENT        PIC 9(08)                  *> CSR_DATE_ENT,     SYS.COLUMNS
    '    02  CSR-TYPE            PIC X(01)                  *> CSR_TYPE,         SYS.COLUMNS
    '    02  CSR-POST-TYPE       PIC X(01)                  *> CSR_POST_TYPE,    SYS.COLUMNS
    '    02  CSR-CHECK-NO        PIC X(12)                  *> CSR_CHECK_NO,     SYS.COLUMNS
    '    02  CSR-DESC-RCPT       PIC X(30)                  *> CSR_DESC_RCPT,    SYS.COLUMNS
    '    02  CSR-AWAIT-DEP-OBJ   PIC X(08)                  *> CSR_AWAIT_DEP_OBJ,SYS.COLUMNS
    '    02  CSR-POST-AWAIT-DEP  PIC X(01)                  *> CSR_POST_AWAIT_DEP,SYS.COLUMNS
    '    02  CSR-ADDL-FLAG       PIC X(01)                  *> CSR_ADDL_FLAG,    SYS.COLUMNS
    '    02  CSR-ACCTCLASS       PIC X(50)
    '    02  CSR-AMOUNT          PIC S9(13)V9(2)            *> CSR_AMOUNT,       SYS.COLUMNS
    '    02  CSR-GL-ACCTCLASS    PIC X(50)
    '    02  CSR-RECON-AMOUNT    PIC S9(13)V9(2)            *> CSR_AMOUNT,       SYS.COLUMNS
    '    02  CSR-RECON-ACCTCLASS PIC X(50)
    '    02  CSR-AUDIT-DATE      PIC 9(08)                  *> CSR_AUDIT_DATE,   SYS.COLUMNS
    '    02  CSR-AUDIT-ID        PIC X(08)                  *> CSR_AUDIT_ID,     SYS.COLUMNS
    '    02  CSR-AUDIT-TIME      PIC 9(08)                  *> CSR_AUDIT_TIME,   SYS.COLUMNS
    '    02  CSR-FILLER          PIC X(50)
    '    02  CSR-APPROVED-FLAG   PIC X(01)                  *> CSR_APPROVED_FLAG,SYS.COLUMNS

    '*************************************************************************

    Partial Public Structure CS_AR_RECEIPT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''---------------------------------------------------------
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            'Declare local variables.
            Dim ReturnStr As String

            ' The format name is upper-cased and trimmed before matching, so "qdbi", " QDBI " and
            ' "Qdbi" all take the QDBI case. Every other value, including an empty string, falls
            ' to Case Else and produces the HP/COMP layout.
            Select Case Trim(UCase(DataFormatString))

                ' This case writes the three-digit RefYear and Amount forms and the 50-wide
                ' account classes into sQDBIInt. It never assigns CsrDiNo, CsrYrNo, CsrAddlFlag or
                ' CsrFiller, so those parts of sQDBIInt keep whatever they held before this call.
                Case "QDBI"
                    'You'll want to pad strings that could go out to fixed-length; CHAR or VARCHAR would 
                    'be fixed, LONG VARCHAR would not be.

                    Try
                        ' The With block writes straight into sQDBIInt, and the text returned at
                        ' the end is that structure's AsString. Its field order is therefore set
                        ' by sQDBIInt's own layout, not by the order of the assignments here.
                        With sQDBIInt
                            ' Each string field uses a pair of If lines rather than If/Else.
                            ' Exactly one of the pair runs, because nothing in between changes the
                            ' field. For example, "7" becomes "7" plus two spaces before
                            ' InflateString widens it to 3, whereas the HP case writes this field
                            ' 2 wide with no inflation.
                            If Me.CsrRefDist IsNot Nothing Then .CsrRefDist = InflateString(Me.CsrRefDist.PadRight(3), 3, "0", False)
                            If Me.CsrRefDist Is Nothing Then .CsrRefDist = InflateString(Space(3), 3, "0", False)
                            ' The year is padded to 4 and converted with the "XXXX" pattern, while
                            ' the HP case writes it 2 wide as plain text. A Nothing year and a
                            ' year of four spaces reach the converter identically.
                            If Me.CsrRefYear IsNot Nothing Then .CsrRefYear = VBStrToQDBIYear(Me.CsrRefYear.PadRight(4), "XXXX")
                            If Me.CsrRefYear Is Nothing Then .CsrRefYear = VBStrToQDBIYear(Space(4), "XXXX")
                            ' CsrNo is numeric in the record layout, but it is written here as
                            ' text. A value such as "123" therefore goes out as "123" plus three
                            ' spaces, not zero-filled.
                            If Me.CsrNo IsNot Nothing Then .CsrNo = VBStrToHPStr(Me.CsrNo.PadRight(6), 6)
                            If Me.CsrNo Is Nothing Then .CsrNo = VBStrToHPStr(Space(6), 6)
                            ' PadRight only widens. "R12" becomes 20 characters, but a
                            ' 25-character receipt number reaches VBStrToHPStr at full length, and
                            ' the width argument of 20 decides what is kept.
                            If Me.CsrRcptNo IsNot Nothing Then .CsrRcptNo = VBStrToHPStr(Me.CsrRcptNo.PadRight(20), 20)
                            If Me.CsrRcptNo Is Nothing Then .CsrRcptNo = VBStrToHPStr(Space(20), 20)
                            If Me.CsrSeqNo IsNot Nothing Then .CsrSeqNo = VBStrToHPStr(Me.CsrSeqNo.PadRight(2), 2)
                            If Me.CsrSeqNo Is Nothing Then .CsrSeqNo = VBStrToHPStr(Space(2), 2)
                            ' Both dates are converted unconditionally. An unset Date goes in as
                            ' its default value rather than as blanks, unlike the string fields,
                            ' where Nothing becomes spaces.
                            .CsrDate = VBDateToHPUnsignedNum(Me.CsrDate)
                            .CsrDateEnt = VBDateToHPUnsignedNum(Me.CsrDateEnt)
                            If Me.CsrType IsNot Nothing Then .CsrType = VBStrToHPStr(Me.CsrType.PadRight(1), 1)
                            If Me.CsrType Is Nothing Then .CsrType = VBStrToHPStr(Space(1), 1)
                            If Me.CsrPostType IsNot Nothing Then .CsrPostType = VBStrToHPStr(Me.CsrPostType.PadRight(1), 1)
                            If Me.CsrPostType Is Nothing Then .CsrPostType = VBStrToHPStr(Space(1), 1)
                            ' The check number keeps the same 12 width in both layouts, so it
                            ' needs no width change when switching formats.
                            If Me.CsrCheckNo IsNot Nothing Then .CsrCheckNo = VBStrToHPStr(Me.CsrCheckNo.PadRight(12), 12)
                            If Me.CsrCheckNo Is Nothing Then .CsrCheckNo = VBStrToHPStr(Space(12), 12)
                            If Me.CsrDescRcpt IsNot Nothing Then .CsrDescRcpt = VBStrToHPStr(Me.CsrDescRcpt.PadRight(30), 30)
                            If Me.CsrDescRcpt Is Nothing Then .CsrDescRcpt = VBStrToHPStr(Space(30), 30)
                            If Me.CsrAwaitDepObj IsNot Nothing Then .CsrAwaitDepObj = VBStrToHPStr(Me.CsrAwaitDepObj.PadRight(8), 8)
                            If Me.CsrAwaitDepObj Is Nothing Then .CsrAwaitDepObj = VBStrToHPStr(Space(8), 8)
                            If Me.CsrPostAwaitDep IsNot Nothing Then .CsrPostAwaitDep = VBStrToHPStr(Me.CsrPostAwaitDep.PadRight(1), 1)
                            If Me.CsrPostAwaitDep Is Nothing Then .CsrPostAwaitDep = VBStrToHPStr(Space(1), 1)
                            ' The account-class fields are padded to 50 here but to 40 in the HP
                            ' case. A value 41 to 50 characters long passes unpadded in the HP
                            ' case, and the HP converter's width of 40 decides how much of it is
                            ' kept.
                            If Me.CsrAcctclass IsNot Nothing Then .CsrAcctclass = VBStrToHPStr(Me.CsrAcctclass.PadRight(50), 50)
                            If Me.CsrAcctclass Is Nothing Then .CsrAcctclass = VBStrToHPStr(Space(50), 50)
                            ' The amount is written as a signed number with 13 digits and 2
                            ' decimals. The HP case passes the same 13 and 2 to VarToCOMP3, so
                            ' only the encoding differs between layouts.
                            .CsrAmount = VarToQDBISignedNum(Me.CsrAmount, 13, 2)
                            If Me.CsrGlAcctclass IsNot Nothing Then .CsrGlAcctclass = VBStrToHPStr(Me.CsrGlAcctclass.PadRight(50), 50)
                            If Me.CsrGlAcctclass Is Nothing Then .CsrGlAcctclass = VBStrToHPStr(Space(50), 50)
                            ' The reconciliation amount uses the same 13-digit, 2-decimal shape as
                            ' CsrAmount.
                            .CsrReconAmount = VarToQDBISignedNum(Me.CsrReconAmount, 13, 2)
                            If Me.CsrReconAcctclass IsNot Nothing Then .CsrReconAcctclass = VBStrToHPStr(Me.CsrReconAcctclass.PadRight(50), 50)
                            If Me.CsrReconAcctclass Is Nothing Then .CsrReconAcctclass = VBStrToHPStr(Space(50), 50)
                            .CsrAuditDate = VBDateToHPUnsignedNum(Me.CsrAuditDate)
                            ' The audit id is 8 wide in this layout but 4 in the HP case. A
                            ' 6-character id therefore fits here, but in the HP case it reaches
                            ' the 4-wide converter at full length.
                            If Me.CsrAuditId IsNot Nothing Then .CsrAuditId = VBStrToHPStr(Me.CsrAuditId.PadRight(8), 8)
                            If Me.CsrAuditId Is Nothing Then .CsrAuditId = VBStrToHPStr(Space(8), 8)
                            ' The audit time is written as an unsigned number of 8 digits with no
                            ' decimal places. The HP case uses VarToCOMP with the same 8 and 0.
                            .CsrAuditTime = VarToHPUnsignedNum(Me.CsrAuditTime, 8, 0)
                            ' CsrApprovedFlag is written only in this case. The HP case writes
                            ' CsrAddlFlag and CsrFiller in its place.
                            If Me.CsrApprovedFlag IsNot Nothing Then .CsrApprovedFlag = VBStrToHPStr(Me.CsrApprovedFlag.PadRight(1), 1)
                            If Me.CsrApprovedFlag Is Nothing Then .CsrApprovedFlag = VBStrToHPStr(Space(1), 1)
                            ' ReturnStr is assigned as the last step inside the Try. Any failure
                            ' in the conversions above therefore skips this assignment and goes to
                            ' the Catch.
                            ReturnStr = sQDBIInt.AsString() ' Return the sQDBIInt structure joined as a string.
                        End With
                    Catch ex As Exception
                        ' The message box is shown before the exception is rethrown, so it appears
                        ' even if the caller handles the ApplicationException.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" + ex.Message + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" + ex.Message + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

                ' Case Else fills sHPInt for the HP/COMP layout. Unlike the QDBI case, it writes
                ' CsrDiNo, CsrYrNo, CsrAddlFlag and CsrFiller, and it omits CsrApprovedFlag.
                Case Else
                    Try
                        With sHPInt
                            ' In this layout CsrRefDist stays 2 wide and goes through VBStrToHPStr
                            ' without inflation.
                            If Me.CsrRefDist IsNot Nothing Then .CsrRefDist = VBStrToHPStr(Me.CsrRefDist.PadRight(2), 2)
                            If Me.CsrRefDist Is Nothing Then .CsrRefDist = VBStrToHPStr(Space(2), 2)
                            ' The year is treated as plain 2-character text here, with no year
                            ' pattern applied.
                            If Me.CsrRefYear IsNot Nothing Then .CsrRefYear = VBStrToHPStr(Me.CsrRefYear.PadRight(2), 2)
                            If Me.CsrRefYear Is Nothing Then .CsrRefYear = VBStrToHPStr(Space(2), 2)
                            If Me.CsrNo IsNot Nothing Then .CsrNo = VBStrToHPStr(Me.CsrNo.PadRight(6), 6)
                            If Me.CsrNo Is Nothing Then .CsrNo = VBStrToHPStr(Space(6), 6)
                            ' CsrDiNo and CsrYrNo are written only in this case.
                            If Me.CsrDiNo IsNot Nothing Then .CsrDiNo = VBStrToHPStr(Me.CsrDiNo.PadRight(2), 2)
                            If Me.CsrDiNo Is Nothing Then .CsrDiNo = VBStrToHPStr(Space(2), 2)
                            If Me.CsrYrNo IsNot Nothing Then .CsrYrNo = VBStrToHPStr(Me.CsrYrNo.PadRight(2), 2)
                            If Me.CsrYrNo Is Nothing Then .CsrYrNo = VBStrToHPStr(Space(2), 2)
                            If Me.CsrRcptNo IsNot Nothing Then .CsrRcptNo = VBStrToHPStr(Me.CsrRcptNo.PadRight(20), 20)
                            If Me.CsrRcptNo Is Nothing Then .CsrRcptNo = VBStrToHPStr(Space(20), 20)
                            If Me.CsrSeqNo IsNot Nothing Then .CsrSeqNo = VBStrToHPStr(Me.CsrSeqNo.PadRight(2), 2)
                            If Me.CsrSeqNo Is Nothing Then .CsrSeqNo = VBStrToHPStr(Space(2), 2)
                            ' Dates are written in COMP form here, rather than the unsigned
                            ' numeric form used by the QDBI case.
                            .CsrDate = VBDateToCOMP(Me.CsrDate)
                            .CsrDateEnt = VBDateToCOMP(Me.CsrDateEnt)
                            If Me.CsrType IsNot Nothing Then .CsrType = VBStrToHPStr(Me.CsrType.PadRight(1), 1)
                            If Me.CsrType Is Nothing Then .CsrType = VBStrToHPStr(Space(1), 1)
                            If Me.CsrPostType IsNot Nothing Then .CsrPostType = VBStrToHPStr(Me.CsrPostType.PadRight(1), 1)
                            If Me.CsrPostType Is Nothing Then .CsrPostType = VBStrToHPStr(Space(1), 1)
                            If Me.CsrCheckNo IsNot Nothing Then .CsrCheckNo = VBStrToHPStr(Me.CsrCheckNo.PadRight(12), 12)
                            If Me.CsrCheckNo Is Nothing Then .CsrCheckNo = VBStrToHPStr(Space(12), 12)
                            If Me.CsrDescRcpt IsNot Nothing Then .CsrDescRcpt = VBStrToHPStr(Me.CsrDescRcpt.PadRight(30), 30)
                            If Me.CsrDescRcpt Is Nothing Then .CsrDescRcpt = VBStrToHPStr(Space(30), 30)
                            If Me.CsrAwaitDepObj IsNot Nothing Then .CsrAwaitDepObj = VBStrToHPStr(Me.CsrAwaitDepObj.PadRight(8), 8)
                            If Me.CsrAwaitDepObj Is Nothing Then .CsrAwaitDepObj = VBStrToHPStr(Space(8), 8)
                            If Me.CsrPostAwaitDep IsNot Nothing Then .CsrPostAwaitDep = VBStrToHPStr(Me.CsrPostAwaitDep.PadRight(1), 1)
                            If Me.CsrPostAwaitDep Is Nothing Then .CsrPostAwaitDep = VBStrToHPStr(Space(1), 1)
                            ' CsrAddlFlag follows the same single-character pattern: Nothing
                            ' becomes one space.
                            If Me.CsrAddlFlag IsNot Nothing Then .CsrAddlFlag = VBStrToHPStr(Me.CsrAddlFlag.PadRight(1), 1)
                            If Me.CsrAddlFlag Is Nothing Then .CsrAddlFlag = VBStrToHPStr(Space(1), 1)
                            ' This is 40 wide, compared with 50 in the QDBI case.
                            If Me.CsrAcctclass IsNot Nothing Then .CsrAcctclass = VBStrToHPStr(Me.CsrAcctclass.PadRight(40), 40)
                            If Me.CsrAcctclass Is Nothing Then .CsrAcctclass = VBStrToHPStr(Space(40), 40)
                            ' COMP-3 packs the amount with the same 13 digits and 2 decimals that
                            ' the QDBI case uses.
                            .CsrAmount = VarToCOMP3(Me.CsrAmount, 13, 2)
                            If Me.CsrGlAcctclass IsNot Nothing Then .CsrGlAcctclass = VBStrToHPStr(Me.CsrGlAcctclass.PadRight(40), 40)
                            If Me.CsrGlAcctclass Is Nothing Then .CsrGlAcctclass = VBStrToHPStr(Space(40), 40)
                            .CsrReconAmount = VarToCOMP3(Me.CsrReconAmount, 13, 2)
                            If Me.CsrReconAcctclass IsNot Nothing Then .CsrReconAcctclass = VBStrToHPStr(Me.CsrReconAcctclass.PadRight(40), 40)
                            If Me.CsrReconAcctclass Is Nothing Then .CsrReconAcctclass = VBStrToHPStr(Space(40), 40)
                            .CsrAuditDate = VBDateToCOMP(Me.CsrAuditDate)
                            ' The audit id is 4 wide in this layout, half of its QDBI width.
                            If Me.CsrAuditId IsNot Nothing Then .CsrAuditId = VBStrToHPStr(Me.CsrAuditId.PadRight(4), 4)
                            If Me.CsrAuditId Is Nothing Then .CsrAuditId = VBStrToHPStr(Space(4), 4)
                            ' The audit time becomes 8 digits with 0 decimals in COMP form.
                            .CsrAuditTime = VarToCOMP(Me.CsrAuditTime, 8, 0)
                            ' CsrFiller appears only in this layout and is written 50 wide.
                            ' Nothing becomes 50 spaces.
                            If Me.CsrFiller IsNot Nothing Then .CsrFiller = VBStrToHPStr(Me.CsrFiller.PadRight(50), 50)
                            If Me.CsrFiller Is Nothing Then .CsrFiller = VBStrToHPStr(Space(50), 50)
                            ' As in the QDBI case, the returned text is built from the whole
                            ' sHPInt structure.
                            ReturnStr = sHPInt.AsString() ' Return the sHPInt structure joined as a string.
                        End With
                    Catch ex As Exception
                        ' This has the same report-then-rethrow behaviour as the QDBI case. The
                        ' original exception survives only as text inside the new message.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" + ex.Message + "<stacktrace>" + ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CS_AR_RECEIPT.  message>" + ex.Message + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try

            End Select

            ' Both Catch blocks rethrow, so this line is reached only after one case has assigned
            ' ReturnStr from its buffer.
            Return ReturnStr

        End Function

    End Structure 'CS_AR_RECEIPT

End Class
