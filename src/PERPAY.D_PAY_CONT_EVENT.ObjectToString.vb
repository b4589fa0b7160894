Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY
   Partial Structure D_PAY_CONT_EVENT : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
      ''' <summary>
      ''' This is the interface entry point. The text comes from the AsString overload that takes
      ''' the format string.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
         ' Reads no state of its own beyond what AsString uses, so the returned text reflects this
         ' instance's current field values and the layout chosen by DataFormatString.
         Return AsString(DataFormatString)
      End Function
      ''' <summary>
      ''' This is the interface entry point for reading. The parsing is done by the FromString
      ''' overload that takes the format string, and its result is cast to the interface.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
         ' Converting the D_PAY_CONT_EVENT structure to the interface type boxes it, so the caller
         ' holds a boxed copy of the parsed record rather than a reference to any field or local.
         Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
      End Function

      ''' <summary>
      ''' Reads one fixed-width record into a new D_PAY_CONT_EVENT, the reverse of AsString: each field
      ''' is read with the decoder that matches the encoder AsString writes it with. "QDBI"
      ''' (trimmed, any case) selects the QDBI layout and any other value the HP layout.
      ''' </summary>
      Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_PAY_CONT_EVENT
          ' Any failure while parsing or decoding, in either branch, lands in the single Catch
          ' below, so callers see an ApplicationException whatever decoder failed and must read
          ' the cause from its Message text.
          Try
              ' Only the fields a branch assigns are filled from str. The QDBI branch leaves
              ' ESsn0, EDist1, ESsn10, ESsn1, EDist2, ESsn20, DSsn2, EYear2 and ERfu as the
              ' constructor set them, and the HP branch leaves EWrNo that way.
              Dim rec As New D_PAY_CONT_EVENT(Nothing)
              ' GetSize applies the same trim and upper-case test, so for a given format string
              ' the size it reports and the layout parsed here come from the same structure.
              Select Case Trim(UCase(DataFormatString))
                  Case "QDBI"
                      ' The parsed layout is stored in the shared sQDBIInt rather than a local, so
                      ' it replaces whatever an earlier call left there and stays there after this
                      ' method returns; GetSize also reads this field.
                      sQDBIInt = sQDBIInt.FromString(str)
                      ' EDiSsn is the only field decoded with DeflateString, and only in this
                      ' layout; the HP branch reads the same field as plain text.
                      rec.EDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.EDiSsn), 2, "0", True)
                      rec.ESsn = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.ESsn), 0)
                      ' The year goes through a QDBI-specific year decoder with "XX" as its second
                      ' argument, whereas the HP branch reads EYear as plain text.
                      rec.EYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.EYear), "XX")
                      rec.EContractType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EContractType))
                      rec.EContractNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EContractNo))
                      rec.EContractNoRev = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EContractNoRev))
                      rec.EAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EAuditId))
                      ' QDBI dates use HPUnsignedNumToVBDate, while the HP branch decodes the same
                      ' dates with COMPToVBDate; the two layouts store these values differently,
                      ' so the decoder must follow the branch.
                      rec.EAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EAuditDate))
                      rec.EAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EAuditTime), 0)
                      rec.ESeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ESeqNo))
                      rec.EType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EType))
                      rec.EPosition = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EPosition), 0)
                      ' The decimal count 2 here matches the second scale argument the HP branch
                      ' passes for ERate, so both layouts yield the same value for the same stored
                      ' amount.
                      rec.ERate = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ERate), 2)
                      rec.EUnits = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EUnits), 2)
                      rec.ERateType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ERateType))
                      rec.EUnitType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EUnitType))
                      rec.EPayType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayType))
                      rec.EStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EStaDedProfile))
                      rec.EPaySchedule = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPaySchedule))
                      rec.EPayrollBegN = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayrollBegN))
                      rec.EPayrollEndN = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayrollEndN))
                      ' ERetBase, EContractPay and EFtdPaid all keep two decimals, as in the HP
                      ' branch.
                      rec.ERetBase = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.ERetBase), 2)
                      rec.ERetCodes = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ERetCodes))
                      rec.EWorkSched = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EWorkSched))
                      rec.EDateBegin = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EDateBegin))
                      rec.EDateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EDateEnd))
                      rec.EContractPay = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EContractPay), 2)
                      rec.EFtdPaid = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EFtdPaid), 2)
                      ' EPctDetail is the only amount read with eight decimals; the HP branch uses
                      ' 8 as well, so the fractional part lines up across layouts.
                      rec.EPctDetail = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.EPctDetail), 8)
                      rec.EDateUploaded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.EDateUploaded))
                      rec.EUploadSeq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EUploadSeq))
                      rec.EStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EStatus))
                      rec.EAccts = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EAccts))
                      rec.ESui = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ESui))
                      rec.EBen = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EBen))
                      rec.EFicaGroup = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EFicaGroup))
                      rec.EMf = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EMf))
                      ' Array index is the field suffix minus one: EPayment_1 lands in EPayment(0)
                      ' and EPayment_52 in EPayment(51). The array must reach index 51 when the
                      ' constructor returns, or these assignments throw and the Catch below
                      ' reports the failure.
                      rec.EPayment(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_1))
                      rec.EPayment(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_2))
                      rec.EPayment(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_3))
                      rec.EPayment(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_4))
                      rec.EPayment(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_5))
                      rec.EPayment(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_6))
                      rec.EPayment(6) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_7))
                      rec.EPayment(7) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_8))
                      rec.EPayment(8) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_9))
                      rec.EPayment(9) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_10))
                      rec.EPayment(10) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_11))
                      rec.EPayment(11) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_12))
                      rec.EPayment(12) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_13))
                      rec.EPayment(13) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_14))
                      rec.EPayment(14) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_15))
                      rec.EPayment(15) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_16))
                      rec.EPayment(16) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_17))
                      rec.EPayment(17) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_18))
                      rec.EPayment(18) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_19))
                      rec.EPayment(19) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_20))
                      rec.EPayment(20) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_21))
                      rec.EPayment(21) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_22))
                      rec.EPayment(22) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_23))
                      rec.EPayment(23) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_24))
                      rec.EPayment(24) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_25))
                      rec.EPayment(25) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_26))
                      rec.EPayment(26) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_27))
                      rec.EPayment(27) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_28))
                      rec.EPayment(28) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_29))
                      rec.EPayment(29) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_30))
                      rec.EPayment(30) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_31))
                      rec.EPayment(31) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_32))
                      rec.EPayment(32) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_33))
                      rec.EPayment(33) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_34))
                      rec.EPayment(34) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_35))
                      rec.EPayment(35) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_36))
                      rec.EPayment(36) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_37))
                      rec.EPayment(37) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_38))
                      rec.EPayment(38) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_39))
                      rec.EPayment(39) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_40))
                      rec.EPayment(40) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_41))
                      rec.EPayment(41) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_42))
                      rec.EPayment(42) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_43))
                      rec.EPayment(43) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_44))
                      rec.EPayment(44) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_45))
                      rec.EPayment(45) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_46))
                      rec.EPayment(46) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_47))
                      rec.EPayment(47) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_48))
                      rec.EPayment(48) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_49))
                      rec.EPayment(49) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_50))
                      rec.EPayment(50) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_51))
                      rec.EPayment(51) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EPayment_52))
                      ' EWrNo exists only in the QDBI layout and is read with no decimals, like
                      ' the other unsigned numbers.
                      rec.EWrNo = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.EWrNo), 0)
                  ' Every other format string goes here, including an empty one or a misspelled
                  ' "QDBI", so a wrong format value silently parses the text as an HP record.
                  Case Else
                      ' HPStruct.FromString pads a short str to the full 274-character record
                      ' before reading, so a short input yields space-filled trailing fields
                      ' instead of an error.
                      sHPInt = sHPInt.FromString(str)
                      ' Columns 0 to 1 of the record, read as plain text.
                      rec.EDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.EDiSsn))
                      ' ESsn0, ESsn10 and ESsn20 are one-character numbers at columns 2, 14 and
                      ' 28; ESsn, ESsn1 and DSsn2 are nine-character numbers at columns 3 to 11,
                      ' 15 to 23 and 29 to 37. All are read with no decimals.
                      rec.ESsn0 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ESsn0), 0)
                      rec.ESsn = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ESsn), 0)
                      rec.EDist1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.EDist1))
                      rec.ESsn10 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ESsn10), 0)
                      rec.ESsn1 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ESsn1), 0)
                      rec.EYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.EYear))
                      rec.EDist2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.EDist2))
                      rec.ESsn20 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.ESsn20), 0)
                      rec.DSsn2 = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.DSsn2), 0)
                      rec.EYear2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.EYear2))
                      rec.EContractType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EContractType))
                      rec.EContractNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.EContractNo))
                      rec.EContractNoRev = QSSHPNET.HPStrToVBStr(New String(sHPInt.EContractNoRev))
                      rec.EAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.EAuditId))
                      ' EAuditDate sits at columns 50 to 53 and EAuditTime at 54 to 57; both
                      ' four-character fields go through the COMP decoders rather than the
                      ' plain-text one.
                      rec.EAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.EAuditDate))
                      rec.EAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.EAuditTime), 0)
                      rec.ESeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.ESeqNo))
                      rec.EType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EType))
                      rec.EPosition = QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.EPosition), 0)
                      ' For these four-character fields the two numeric arguments sum to seven,
                      ' twice the field width less one; the six-character ERetBase, EContractPay,
                      ' EFtdPaid and EPctDetail use pairs summing to eleven.
                      rec.ERate = QSSHPNET.COMP3ToVar(New String(sHPInt.ERate), 5, 2)
                      rec.EUnits = QSSHPNET.COMP3ToVar(New String(sHPInt.EUnits), 5, 2)
                      rec.ERateType = QSSHPNET.HPStrToVBStr(New String(sHPInt.ERateType))
                      rec.EUnitType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EUnitType))
                      rec.EPayType = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayType))
                      rec.EStaDedProfile = QSSHPNET.HPStrToVBStr(New String(sHPInt.EStaDedProfile))
                      rec.EPaySchedule = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPaySchedule))
                      rec.EPayrollBegN = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayrollBegN))
                      rec.EPayrollEndN = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayrollEndN))
                      ' Nine and two for a six-character field; EPctDetail below splits the same
                      ' eleven as three and eight.
                      rec.ERetBase = QSSHPNET.COMP3ToVar(New String(sHPInt.ERetBase), 9, 2)
                      rec.ERetCodes = QSSHPNET.HPStrToVBStr(New String(sHPInt.ERetCodes))
                      rec.EWorkSched = QSSHPNET.HPStrToVBStr(New String(sHPInt.EWorkSched))
                      rec.EDateBegin = QSSHPNET.COMPToVBDate(New String(sHPInt.EDateBegin))
                      rec.EDateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.EDateEnd))
                      rec.EContractPay = QSSHPNET.COMP3ToVar(New String(sHPInt.EContractPay), 9, 2)
                      rec.EFtdPaid = QSSHPNET.COMP3ToVar(New String(sHPInt.EFtdPaid), 9, 2)
                      rec.EPctDetail = QSSHPNET.COMP3ToVar(New String(sHPInt.EPctDetail), 3, 8)
                      rec.EDateUploaded = QSSHPNET.COMPToVBDate(New String(sHPInt.EDateUploaded))
                      rec.EUploadSeq = QSSHPNET.HPStrToVBStr(New String(sHPInt.EUploadSeq))
                      rec.EStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.EStatus))
                      rec.EAccts = QSSHPNET.HPStrToVBStr(New String(sHPInt.EAccts))
                      rec.ESui = QSSHPNET.HPStrToVBStr(New String(sHPInt.ESui))
                      rec.EBen = QSSHPNET.HPStrToVBStr(New String(sHPInt.EBen))
                      rec.EFicaGroup = QSSHPNET.HPStrToVBStr(New String(sHPInt.EFicaGroup))
                      rec.EMf = QSSHPNET.HPStrToVBStr(New String(sHPInt.EMf))
                      ' Same index shift as the QDBI branch: each one-character flag from columns
                      ' 172 to 223 goes into EPayment at its suffix minus one.
                      rec.EPayment(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_1))
                      rec.EPayment(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_2))
                      rec.EPayment(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_3))
                      rec.EPayment(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_4))
                      rec.EPayment(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_5))
                      rec.EPayment(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_6))
                      rec.EPayment(6) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_7))
                      rec.EPayment(7) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_8))
                      rec.EPayment(8) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_9))
                      rec.EPayment(9) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_10))
                      rec.EPayment(10) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_11))
                      rec.EPayment(11) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_12))
                      rec.EPayment(12) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_13))
                      rec.EPayment(13) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_14))
                      rec.EPayment(14) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_15))
                      rec.EPayment(15) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_16))
                      rec.EPayment(16) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_17))
                      rec.EPayment(17) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_18))
                      rec.EPayment(18) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_19))
                      rec.EPayment(19) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_20))
                      rec.EPayment(20) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_21))
                      rec.EPayment(21) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_22))
                      rec.EPayment(22) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_23))
                      rec.EPayment(23) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_24))
                      rec.EPayment(24) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_25))
                      rec.EPayment(25) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_26))
                      rec.EPayment(26) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_27))
                      rec.EPayment(27) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_28))
                      rec.EPayment(28) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_29))
                      rec.EPayment(29) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_30))
                      rec.EPayment(30) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_31))
                      rec.EPayment(31) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_32))
                      rec.EPayment(32) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_33))
                      rec.EPayment(33) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_34))
                      rec.EPayment(34) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_35))
                      rec.EPayment(35) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_36))
                      rec.EPayment(36) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_37))
                      rec.EPayment(37) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_38))
                      rec.EPayment(38) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_39))
                      rec.EPayment(39) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_40))
                      rec.EPayment(40) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_41))
                      rec.EPayment(41) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_42))
                      rec.EPayment(42) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_43))
                      rec.EPayment(43) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_44))
                      rec.EPayment(44) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_45))
                      rec.EPayment(45) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_46))
                      rec.EPayment(46) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_47))
                      rec.EPayment(47) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_48))
                      rec.EPayment(48) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_49))
                      rec.EPayment(49) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_50))
                      rec.EPayment(50) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_51))
                      rec.EPayment(51) = QSSHPNET.HPStrToVBStr(New String(sHPInt.EPayment_52))
                      ' ERfu, the fifty trailing characters at columns 224 to 273, is read only in
                      ' the HP layout.
                      rec.ERfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.ERfu))
              End Select
              ' Reached only when every decode in the chosen branch has succeeded; there is no
              ' partially filled return.
              Return rec
          Catch ex As Exception
              ' When HPStruct.FromString fails, its own Catch has already shown a message box and
              ' thrown an ApplicationException, which this Catch receives, so the user sees two
              ' boxes, the inner one first.
              MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
              ' The thrown text embeds the caught exception's message and stack trace, so after a
              ' nested failure it carries the inner "Internal FromString" text inside this outer
              ' one.
              Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
          End Try
      End Function
      ''' <summary>
      ''' Fields are marshaled in declaration order with no separators, each taking SizeConst
      ''' characters. Reordering, inserting or resizing a field shifts the column of every later
      ''' field in the text record. With one byte per char the record totals 274 characters.
      ''' </summary>
      Private Structure HPStruct
         ''' <summary>
         ''' Columns 0 to 1. Each field is a fixed-length character array whose SizeConst is its
         ''' width in the text record.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDiSsn() As Char
         ''' <summary>
         ''' Column 2, followed by ESsn at 3 to 11, EDist1 at 12 to 13 and ESsn10 at 14.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn0() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend ESsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDist1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn10() As Char
         ''' <summary>
         ''' Columns 15 to 23; EYear follows at 24 to 25 and EDist2 at 26 to 27.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend ESsn1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDist2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn20() As Char
         ''' <summary>
         ''' Columns 29 to 37, right after the one-character ESsn20 at 28; EYear2 follows at 38 to
         ''' 39.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend DSsn2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EYear2() As Char
         ''' <summary>
         ''' EContractType, EContractNo and EContractNoRev take two characters each, columns 40 to
         ''' 45.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractNoRev() As Char
         ''' <summary>
         ''' Columns 46 to 49. EAuditDate at 50 to 53 and EAuditTime at 54 to 57 follow, both
         ''' decoded as COMP values rather than text.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditTime() As Char
         ''' <summary>
         ''' ESeqNo is at 58 to 61 and EType at 62 to 65, both read as plain text.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend ESeqNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EType() As Char
         ''' <summary>
         ''' Columns 66 to 71, the only six-character field read as an unsigned number.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPosition() As Char
         ''' <summary>
         ''' Columns 72 to 75, then EUnits at 76 to 79; both four-character amounts with two
         ''' decimals when decoded.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend ERate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EUnits() As Char
         ''' <summary>
         ''' One character each, at columns 80 and 81.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ERateType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EUnitType() As Char
         ''' <summary>
         ''' EPayType at 82 to 85, then EStaDedProfile at 86 to 91 and EPaySchedule at 92 to 97.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EPayType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EStaDedProfile() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPaySchedule() As Char
         ''' <summary>
         ''' EPayrollBegN at 98 to 99 and EPayrollEndN at 100 to 101.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EPayrollBegN() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EPayrollEndN() As Char
         ''' <summary>
         ''' Columns 102 to 107, a six-character amount decoded with two decimals.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend ERetBase() As Char
         ''' <summary>
         ''' Columns 108 to 115, eight characters read as a single string.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=8)> Friend ERetCodes() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EWorkSched() As Char
         ''' <summary>
         ''' EDateBegin at 120 to 123 and EDateEnd at 124 to 127, both COMP dates like EAuditDate.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateBegin() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateEnd() As Char
         ''' <summary>
         ''' EContractPay, EFtdPaid and EPctDetail occupy 128 to 133, 134 to 139 and 140 to 145.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EContractPay() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EFtdPaid() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPctDetail() As Char
         ''' <summary>
         ''' Columns 146 to 149, decoded as a COMP date.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateUploaded() As Char
         ''' <summary>
         ''' EUploadSeq at 150 to 151, then five one-character fields from EStatus at 152 to
         ''' EFicaGroup at 156.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EUploadSeq() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EAccts() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESui() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EBen() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EFicaGroup() As Char
         ''' <summary>
         ''' Columns 157 to 171; fifteen characters, the widest field before ERfu.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=15)> Friend EMf() As Char
         ''' <summary>
         ''' These are fifty-two one-character payment flags. With one byte per char, EPayment_1
         ''' sits at zero-based column 172 and EPayment_52 at column 223, and ERfu follows at
         ''' columns 224 to 273.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_29() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_30() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_31() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_32() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_33() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_34() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_35() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_36() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_37() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_38() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_39() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_40() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_41() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_42() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_43() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_44() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_45() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_46() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_47() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_48() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_49() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_50() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_51() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_52() As Char
         ''' <summary>
         ''' Columns 224 to 273, the last fifty characters; its end marks the end of the
         ''' 274-character record.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=50)> Friend ERfu() As Char
         ''' <summary>
         ''' Produces the fixed-width text that FromString reads back: the structure is marshaled to
         ''' unmanaged memory and each resulting byte becomes one character.
         ''' </summary>
         Friend Function AsString() As String
            Try
               ' Marshal.SizeOf gives the marshaled width of the whole structure, which sets both
               ' the buffer and the output length.
               Dim iLen As Integer = Marshal.SizeOf(Me)
               ' VB array bounds are upper indices, so this array holds exactly iLen bytes.
               Dim barr(Marshal.SizeOf(Me) - 1) As Byte
               ' If AllocHGlobal throws, the inner Try has not started, so the Finally never frees
               ' a pointer that was not obtained; the outer Catch reports the failure.
               Dim pLocal As IntPtr = Marshal.AllocHGlobal(iLen)
               ' The inner Try guarantees the unmanaged buffer is released whether StructureToPtr
               ' or Copy succeeds or throws; a throw then continues to the outer Catch.
               Try
                  ' Each character array is written at its declared offset, so the buffer holds
                  ' the fields back to back in declaration order, 274 bytes in all.
                  Marshal.StructureToPtr(Me, pLocal, True)
                  ' The bytes must be copied out before FreeHGlobal releases the buffer. Swapping
                  ' these two steps would read freed memory.
                  Marshal.Copy(pLocal, barr, 0, iLen)
               Finally
                  ' Runs before the outer Catch sees any exception, so no path leaves the buffer
                  ' allocated.
                  Marshal.FreeHGlobal(pLocal)
               End Try
               ' Chr maps each byte through the ANSI code page, the same page StringToHGlobalAnsi
               ' uses in FromString, so text produced here reads back to the same field values.
               AsString = ByteArrayToString(barr)
            Catch ex As Exception
               ' The user sees a modal box first. The caller then gets an ApplicationException
               ' whose text carries the original message and stack trace.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               ' The message names "Internal AsString", which tells it apart from errors raised by
               ' the outer structure's methods.
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Returns a new HPStruct parsed from str. Me supplies only the type and is left
         ''' unchanged.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct
            ' FromString is a Friend instance method only because it needs an HPStruct value to
            ' call on; D_PAY_CONT_EVENT calls it on its shared sHPInt.
            Try
               ' iLen is 274 for this layout, the number of bytes the padded string must at least
               ' supply.
               Dim iLen As Integer = Marshal.SizeOf(Me)
               ' PtrToStructure below reads the full structure size from this buffer, so a
               ' shorter str is first padded with spaces to one whole record. StringToHGlobalAnsi
               ' converts through the system ANSI code page and appends a trailing null.
               Dim pLocal As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
               ' PtrToStructure builds a new HPStruct whose arrays each hold exactly SizeConst
               ' characters. A 200-character str is padded with 74 spaces, so EPayment_29 through
               ' EPayment_52 and all of ERfu come back as spaces; characters past column 273 are
               ' ignored.
               FromString = CType(Marshal.PtrToStructure(pLocal, Me.GetType), HPStruct)
               ' The returned structure holds its own managed arrays, so the unmanaged buffer is
               ' no longer needed once PtrToStructure returns.
               Marshal.FreeHGlobal(pLocal)
            Catch ex As Exception
               ' This box is the first of two the user sees, because D_PAY_CONT_EVENT.FromString
               ' catches the exception thrown next and shows its own.
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Converts marshaled bytes to text one character per byte; AsString relies on it to give
         ''' a string exactly as long as the structure.
         ''' </summary>
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               ' SLen is only used for the Nothing case below; for a real array the result length
               ' comes from the array itself.
               Dim SLen As Integer = Marshal.SizeOf(sHPInt)
               ' A missing array yields a blank record of spaces as wide as sHPInt marshals to. An
               ' empty array instead yields an empty string.
               If byteArray Is Nothing Then
                  ' Space(1) is a one-character string, and the conversion to Char takes that
                  ' character, so the result is SLen spaces, 274 for this layout.
                  ByteArrayToString = New String(CType(Space(1), Char), SLen)
                  ' Exit Function returns the blank record already assigned to the function name.
                  Exit Function
               End If
               ' Starting from an empty string means an empty array skips the loop and returns "".
               ByteArrayToString = ""
               ' Each byte becomes one character, so the string length equals the byte count. Chr
               ' maps bytes above 127 through the current ANSI code page.
               For Each b As Byte In byteArray
                  ' Byte values 0 to 255 are all valid for Chr, so the loop cannot fail on range;
                  ' a zero byte becomes a null character in the string.
                  ByteArrayToString &= Chr(b).ToString
               Next b
            Catch ex As Exception
               ' Reached only if something in the conversion throws; the box shows before the
               ' ApplicationException is raised.
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Produces two bytes per character, whereas ByteArrayToString reads one byte per
         ''' character, so the two are not inverses of each other.
         ''' </summary>
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            ' Nothing for str makes GetBytes throw, and the Catch below reports that failure like
            ' any other.
            Try
               ' UnicodeEncoding writes UTF-16 little-endian without a byte-order mark, two bytes
               ' per character, so a 274-character record gives 548 bytes.
               StringToByteArray = (New UnicodeEncoding).GetBytes(str)
            Catch ex As Exception
               ' The message names this method, so a failure here is told apart from the
               ' byte-to-string direction.
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               ' As elsewhere in this structure, the caller receives an ApplicationException
               ' carrying the original message and stack trace in its text.
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure
   End Structure
End Class
