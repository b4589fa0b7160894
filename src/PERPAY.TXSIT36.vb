Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

	Partial Public Structure TXSIT36 : Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Fields are laid out in declaration order with their SizeConst widths, 232 chars in
            ''' all: EffDate at 0, AuditDate 4, AuditId 8, Comment 12, SupRate 42, Whallow 44,
            ''' Adjustment 48, Over_1 52, NotOver_1 102, TaxBase_1 152 and TaxPct_1 192. Changing
            ''' one width or the order moves every later field.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36EffDate() As Char
            ''' <summary>
            ''' AuditDate takes characters 4 to 7, directly after EffDate. It has the same 4-char
            ''' width, and FromString reads both dates with the same COMPToVBDate decoder in the HP
            ''' branch.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36AuditDate() As Char
            ''' <summary>
            ''' AuditId takes characters 8 to 11. The QDBI layout gives the same field 8 characters,
            ''' but both branches turn it into text with HPStrToVBStr.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36AuditId() As Char
            ''' <summary>
            ''' Comment takes characters 12 to 41. It is the only field whose width, 30 characters,
            ''' is the same in the HP and QDBI layouts.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txsit36Comment() As Char
            ''' <summary>
            ''' SupRate takes characters 42 and 43 and is the narrowest field in the HP layout, half
            ''' its QDBI width of 4. FromString reads it with COMPToVar, passing 4 as the second
            ''' argument, the same value the QDBI branch passes for this field.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit36SupRate() As Char
            ''' <summary>
            ''' Whallow takes characters 44 to 47. FromString decodes it with COMP3ToVar using the
            ''' counts 5 and 2, the same pair used for each TaxBase entry of the same width.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36Whallow() As Char
            ''' <summary>
            ''' Adjustment takes characters 48 to 51 and is the last header field, so the Over block
            ''' begins right after it at 52. It is decoded with the counts 3 and 4 rather than 5 and
            ''' 2.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36Adjustment() As Char
            ''' <summary>
            ''' Each group of ten is stored as one run, with all Over fields before any NotOver
            ''' field, not bracket by bracket. Over_n starts at 52 + 5*(n-1), so Over_10 is at 97.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_1() As Char
            ''' <summary>
            ''' Over_2 begins at 57, five characters after Over_1. Each Over_n feeds Over(n-1) in
            ''' FromString, so the suffix is always one more than the array index.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_8() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_9() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36Over_10() As Char
            ''' <summary>
            ''' NotOver_n begins at 102 + 5*(n-1), so NotOver_10 takes characters 147 to 151. Each
            ''' NotOver entry sits exactly 50 characters after the Over entry with the same suffix.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_8() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_9() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit36NotOver_10() As Char
            ''' <summary>
            ''' TaxBase_n begins at 152 + 4*(n-1), so TaxBase_10 takes characters 188 to 191. These
            ''' entries are one character narrower than the Over and NotOver entries, which is why
            ''' their COMP-3 counts are 5 and 2 instead of 6 and 2.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_8() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_9() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxBase_10() As Char
            ''' <summary>
            ''' TaxPct_n begins at 192 + 4*(n-1). TaxPct_10 takes characters 228 to 231, the last
            ''' four positions of the 232-character HP record.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_1() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_2() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_3() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_4() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_5() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_6() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_7() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_8() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_9() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit36TaxPct_10() As Char
        End Structure

		''' <summary>
		''' Builds a new TXSIT36 from one raw record. The instance this is called on is neither read
		''' nor changed.
		''' </summary>
		Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSIT36
			' The record is built up in tempVar and is returned only after every assignment in the
			' chosen branch has succeeded. A failure partway through therefore hands no partly
			' filled TXSIT36 back to the caller.
			Try
				' Both branches assign indexes 0 to 9 of all four arrays. This constructor must
				' therefore leave each array holding ten elements, or the first indexed assignment
				' throws and ends in the Catch.
				Dim tempVar As New TXSIT36(Nothing)
				' Only "QDBI", matched after trimming and upper-casing, selects the QDBI layout.
				' Any other value, including an empty string, decodes str with the HPStruct
				' layout.
				Select Case Trim(UCase(DataFormatString))

					' The QDBI record is 394 characters. QDBIStruct.FromString pads a shorter str
					' with spaces, so any trailing fields it lacks are decoded from blanks, and
					' characters past position 393 are never read.
					Case "QDBI"
						' Both branches must fill the same fields with the same last argument: 4
						' for SupRate and Adjustment, 2 for Whallow and the bracket limits and
						' bases, and 6 for the percentages. A field added to one branch must be
						' added to the other.
						sQDBIInt = sQDBIInt.FromString(str)

                        ' EffDate comes from characters 0 to 7 of the QDBI record. New String
                        ' copies exactly the eight chars of the array, so the decoder always gets
                        ' a fixed-width value.
                        tempVar.Txsit36EffDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit36EffDate))
                        ' AuditDate takes characters 8 to 15 and goes through the same unsigned
                        ' date reader as EffDate, so both dates follow the same conversion rules.
                        tempVar.Txsit36AuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit36AuditDate))
                        ' AuditId takes characters 16 to 23. HPStrToVBStr is the same text reader
                        ' the HP branch applies to its 4-char AuditId.
                        tempVar.Txsit36AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit36AuditId))
                        ' Comment takes characters 24 to 53. It is the only field whose width is
                        ' the same in both layouts, so its text is identical for a given record.
                        tempVar.Txsit36Comment = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit36Comment))
                        ' SupRate and the TaxPct entries are the only numbers read unsigned in
                        ' this branch. Every other number goes through the signed reader. Option
                        ' Strict Off lets each result be assigned to a Double field without an
                        ' explicit conversion. A result that cannot convert throws at run time and
                        ' is reported by the Catch.
                        tempVar.Txsit36SupRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36SupRate), 4)
                        ' Whallow takes characters 58 to 65, directly after the 4-char SupRate at
                        ' 54 to 57. The second argument is 2, as it is for every bracket amount
                        ' below.
                        tempVar.Txsit36Whallow = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Whallow), 2)
                        ' Adjustment takes characters 66 to 73, the last header field. Its second
                        ' argument is 4, unlike Whallow's 2, and the bracket blocks begin at 74.
                        tempVar.Txsit36Adjustment = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Adjustment), 4)
                        ' The Over block begins here at character 74. Over_1 fills index 0, and
                        ' every later suffix n goes to index n-1, each nine characters further on.
                        tempVar.Txsit36Over(0) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_1), 2)
                        tempVar.Txsit36Over(1) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_2), 2)
                        tempVar.Txsit36Over(2) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_3), 2)
                        tempVar.Txsit36Over(3) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_4), 2)
                        tempVar.Txsit36Over(4) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_5), 2)
                        tempVar.Txsit36Over(5) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_6), 2)
                        tempVar.Txsit36Over(6) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_7), 2)
                        tempVar.Txsit36Over(7) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_8), 2)
                        tempVar.Txsit36Over(8) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_9), 2)
                        ' Over_10 takes characters 155 to 163 and fills index 9. This method
                        ' writes only indexes 0 to 9 of each array.
                        tempVar.Txsit36Over(9) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36Over_10), 2)
                        ' NotOver_1 begins at 164, directly after the ten 9-char Over entries.
                        ' Each NotOver(n-1) therefore lies exactly 90 characters after Over(n-1).
                        tempVar.Txsit36NotOver(0) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_1), 2)
                        tempVar.Txsit36NotOver(1) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_2), 2)
                        tempVar.Txsit36NotOver(2) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_3), 2)
                        tempVar.Txsit36NotOver(3) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_4), 2)
                        tempVar.Txsit36NotOver(4) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_5), 2)
                        tempVar.Txsit36NotOver(5) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_6), 2)
                        tempVar.Txsit36NotOver(6) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_7), 2)
                        tempVar.Txsit36NotOver(7) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_8), 2)
                        tempVar.Txsit36NotOver(8) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_9), 2)
                        ' NotOver_10 takes characters 245 to 253. It ends the second 90-character
                        ' block, and the next character begins TaxBase.
                        tempVar.Txsit36NotOver(9) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36NotOver_10), 2)
                        ' TaxBase_1 begins at 254. The TaxBase entries are 8 characters each, one
                        ' narrower than the Over and NotOver entries, and keep the same second
                        ' argument of 2.
                        tempVar.Txsit36TaxBase(0) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_1), 2)
                        tempVar.Txsit36TaxBase(1) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_2), 2)
                        tempVar.Txsit36TaxBase(2) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_3), 2)
                        tempVar.Txsit36TaxBase(3) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_4), 2)
                        tempVar.Txsit36TaxBase(4) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_5), 2)
                        tempVar.Txsit36TaxBase(5) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_6), 2)
                        tempVar.Txsit36TaxBase(6) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_7), 2)
                        tempVar.Txsit36TaxBase(7) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_8), 2)
                        tempVar.Txsit36TaxBase(8) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_9), 2)
                        ' TaxBase_10 takes characters 326 to 333, the last of the ten 8-char
                        ' entries totalling 80 characters.
                        tempVar.Txsit36TaxBase(9) = QSSNETBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit36TaxBase_10), 2)
                        ' TaxPct_1 begins at 334. These entries are 6 characters each and are read
                        ' with the unsigned reader and a second argument of 6.
                        tempVar.Txsit36TaxPct(0) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_1), 6)
                        tempVar.Txsit36TaxPct(1) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_2), 6)
                        tempVar.Txsit36TaxPct(2) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_3), 6)
                        tempVar.Txsit36TaxPct(3) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_4), 6)
                        tempVar.Txsit36TaxPct(4) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_5), 6)
                        tempVar.Txsit36TaxPct(5) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_6), 6)
                        tempVar.Txsit36TaxPct(6) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_7), 6)
                        tempVar.Txsit36TaxPct(7) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_8), 6)
                        tempVar.Txsit36TaxPct(8) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_9), 6)
                        ' TaxPct_10 takes characters 388 to 393, the final six characters of the
                        ' 394-character QDBI record.
                        tempVar.Txsit36TaxPct(9) = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit36TaxPct_10), 6)

                    ' The HP record is 232 characters. HPStruct.FromString pads a shorter str with
                    ' spaces and ignores anything beyond position 231, just as the QDBI branch
                    ' does for its own length.
                    Case Else
                        ' FromString returns a new value rather than filling the instance it is
                        ' called on, so its result must be assigned back to sHPInt before any
                        ' field below is read.
                        sHPInt = sHPInt.FromString(str)

                        ' In the HP layout the dates are 4-char COMP binary values. The QDBI
                        ' branch reads the same dates as unsigned numbers, so each branch needs
                        ' its own date decoder.
                        tempVar.Txsit36EffDate = QSSNETBase.QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit36EffDate))
                        ' AuditDate takes characters 4 to 7 and uses the same COMPToVBDate decoder
                        ' as EffDate.
                        tempVar.Txsit36AuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit36AuditDate))
                        ' AuditId takes characters 8 to 11. It is half its QDBI width, but it goes
                        ' through the same HPStrToVBStr text reader.
                        tempVar.Txsit36AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit36AuditId))
                        ' Comment takes characters 12 to 41. It is the one field decoded from the
                        ' same width in both branches.
                        tempVar.Txsit36Comment = QSSNETBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit36Comment))
                        ' SupRate takes characters 42 and 43. It is read with COMPToVar, the
                        ' binary reader also used for the percentages, rather than with the COMP-3
                        ' reader used for the amounts below.
                        tempVar.Txsit36SupRate = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36SupRate), 4)
                        ' In COMP-3 each byte holds two digits, and the last half-byte holds the
                        ' sign. The two counts passed must therefore fit the field. 5+2 = 7 digits
                        ' plus sign fill the 4-char Whallow and TaxBase fields, and 3+4 does the
                        ' same for Adjustment. 6+2 = 8 digits plus sign need the 5-char Over and
                        ' NotOver fields.
                        tempVar.Txsit36Whallow = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Whallow), 5, 2)
                        ' Adjustment takes characters 48 to 51, the last header field before the
                        ' Over block starts at 52.
                        tempVar.Txsit36Adjustment = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Adjustment), 3, 4)
                        ' Over_1 takes characters 52 to 56 and fills index 0. Each following entry
                        ' is five characters later and one index higher.
                        tempVar.Txsit36Over(0) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_1), 6, 2)
                        tempVar.Txsit36Over(1) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_2), 6, 2)
                        tempVar.Txsit36Over(2) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_3), 6, 2)
                        tempVar.Txsit36Over(3) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_4), 6, 2)
                        tempVar.Txsit36Over(4) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_5), 6, 2)
                        tempVar.Txsit36Over(5) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_6), 6, 2)
                        tempVar.Txsit36Over(6) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_7), 6, 2)
                        tempVar.Txsit36Over(7) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_8), 6, 2)
                        tempVar.Txsit36Over(8) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_9), 6, 2)
                        ' Over_10 takes characters 97 to 101 and fills index 9, the last Over
                        ' index this method writes.
                        tempVar.Txsit36Over(9) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36Over_10), 6, 2)
                        ' NotOver_1 begins at 102, so each NotOver entry sits 50 characters after
                        ' the Over entry with the same suffix.
                        tempVar.Txsit36NotOver(0) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_1), 6, 2)
                        tempVar.Txsit36NotOver(1) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_2), 6, 2)
                        tempVar.Txsit36NotOver(2) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_3), 6, 2)
                        tempVar.Txsit36NotOver(3) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_4), 6, 2)
                        tempVar.Txsit36NotOver(4) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_5), 6, 2)
                        tempVar.Txsit36NotOver(5) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_6), 6, 2)
                        tempVar.Txsit36NotOver(6) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_7), 6, 2)
                        tempVar.Txsit36NotOver(7) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_8), 6, 2)
                        tempVar.Txsit36NotOver(8) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_9), 6, 2)
                        ' NotOver_10 takes characters 147 to 151, ending the 50-character NotOver
                        ' block.
                        tempVar.Txsit36NotOver(9) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36NotOver_10), 6, 2)
                        ' TaxBase_1 takes characters 152 to 155. It uses the counts 5 and 2, like
                        ' Whallow, because it has the same 4-char width.
                        tempVar.Txsit36TaxBase(0) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_1), 5, 2)
                        tempVar.Txsit36TaxBase(1) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_2), 5, 2)
                        tempVar.Txsit36TaxBase(2) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_3), 5, 2)
                        tempVar.Txsit36TaxBase(3) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_4), 5, 2)
                        tempVar.Txsit36TaxBase(4) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_5), 5, 2)
                        tempVar.Txsit36TaxBase(5) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_6), 5, 2)
                        tempVar.Txsit36TaxBase(6) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_7), 5, 2)
                        tempVar.Txsit36TaxBase(7) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_8), 5, 2)
                        tempVar.Txsit36TaxBase(8) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_9), 5, 2)
                        ' TaxBase_10 takes characters 188 to 191. The percentage block begins at
                        ' 192.
                        tempVar.Txsit36TaxBase(9) = QSSNETBase.QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit36TaxBase_10), 5, 2)
                        ' The percentages are 4-char COMP binary values. They use the same scale
                        ' of 6 as the QDBI branch, so both formats yield the same number for the
                        ' same rate.
                        tempVar.Txsit36TaxPct(0) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_1), 6)
                        ' TaxPct_2 begins at 196. Every percentage entry is four characters wide
                        ' and is read with the same second argument of 6.
                        tempVar.Txsit36TaxPct(1) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_2), 6)
                        tempVar.Txsit36TaxPct(2) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_3), 6)
                        tempVar.Txsit36TaxPct(3) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_4), 6)
                        tempVar.Txsit36TaxPct(4) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_5), 6)
                        tempVar.Txsit36TaxPct(5) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_6), 6)
                        tempVar.Txsit36TaxPct(6) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_7), 6)
                        tempVar.Txsit36TaxPct(7) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_8), 6)
                        tempVar.Txsit36TaxPct(8) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_9), 6)
                        ' TaxPct_10 takes characters 228 to 231, the last four characters of the
                        ' 232-character HP record.
                        tempVar.Txsit36TaxPct(9) = QSSNETBase.QSSHPNET.COMPToVar(New String(sHPInt.Txsit36TaxPct_10), 6)

				End Select
				' This line is reached only when the chosen branch has finished without an
				' exception, so every indexed entry from 0 to 9 in all four arrays has been set.
				Return tempVar
			Catch excpt As Exception
				' The message box is modal, so the throw below waits until it is dismissed.
				' Callers always get an ApplicationException. The original exception is not
				' attached as InnerException; only its message and stack trace are carried, as
				' text.
				MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT36.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
				' The text begins with "Error in Public FromString", which tells it apart from the
				' layout structures' "Error in Internal FromString". A failure inside those inner
				' methods has already shown its own message box and thrown, so the user sees two
				' boxes and this message contains the inner one.
				Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT36.  message>" & excpt.Message.ToString & "<stacktrace>" & excpt.StackTrace.ToString)
			End Try
		End Function

		''' <summary>
		''' Returns the text for this instance; obj is not read.
		''' </summary>
		Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
			' DataFormatString is passed through unchanged, so any rule for choosing the layout
			' comes from AsString.
			Return AsString(DataFormatString)
		End Function

		''' <summary>
		''' The result is the parsed TXSIT36 boxed as IMasterfileRetriever, so changes to it do not
		''' reach this instance.
		''' </summary>
		Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
			' Both arguments are passed straight to FromString. Layout selection by
			' DataFormatString and the ApplicationException on failure are therefore the same as
			' for a direct FromString call.
			Return FromString(str, DataFormatString)
		End Function

	End Structure

End Class
