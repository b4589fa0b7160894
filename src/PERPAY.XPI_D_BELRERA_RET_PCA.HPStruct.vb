' Describes one fixed-width record as a structure ready for marshaling. Each field is a Char array
' whose unmanaged length is fixed by a ByValArray SizeConst, and the fields follow one another in
' declaration order. The widths add up to 600 characters, and each field starts at the sum of the
' widths declared before it. HPStruct is private to XPI_D_BELRERA_RET_PCA, so only that type's
' code can fill or read it, and it reaches the Friend fields directly by name. Because the layout
' depends only on position, the declaration order, the SizeConst values and the array lengths
' assigned at run time must stay in step with any buffer this structure is marshaled to or from.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY


    Partial Public Structure XPI_D_BELRERA_RET_PCA : Implements IMasterfileRetriever
        Private Partial Structure HPStruct

            ''' <summary>
            ''' The record starts here at position 0, with PicaDiNo at 0..1, PicaYrNo at 2..3 and
            ''' PicaIdNo at 4..7. A structure has no StructLayout shown, so it takes the default
            ''' sequential layout with the ANSI character set, where each Char marshals as one byte;
            ''' under that default the character positions in these comments are also byte offsets.
            ''' Marshal.PtrToStructure creates each array with exactly SizeConst elements.
            ''' Marshal.StructureToPtr throws ArgumentException for any array whose length differs,
            ''' so callers must allocate and pad every array to its declared width before marshaling
            ''' out.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaYrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaIdNo() As Char
            ''' <summary>
            ''' PicaSsn0 is one character at position 8, directly followed by the nine-character
            ''' PicaSsn at 9..17. They are two separate fields, so a ten-character value must be
            ''' split across both. Changing either width moves every field after them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PicaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PicaWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaDist() As Char
            ''' <summary>
            ''' Same pattern as the pair above: PicaSsn20 is one character at 28 and PicaSsn2 fills
            ''' 29..37. PicaWarrant then takes 38..45.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSsn20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PicaSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PicaWarrant() As Char
            ''' <summary>
            ''' The first four-character field, at 50..53, with PicaDatePerEnd at 54..57. Many later
            ''' fields share this width. The declaration only fixes the width, not the content, so
            ''' any conversion between these four characters and a date or number belongs to the
            ''' code that reads or writes them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaDatePerStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaDatePerEnd() As Char
            ''' <summary>
            ''' PicaLastName is one of only two 20-character fields and spans 54..73, and
            ''' PicaFirstName follows at 74..85. A shorter name must still be held in an array of
            ''' exactly 20 or 12 elements. Which padding character fills the remainder is up to the
            ''' caller.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PicaLastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PicaFirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaMidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaSex() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaEthnic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaEmpType() As Char
            ''' <summary>
            ''' PicaMStat_1 through PicaMStat_6 are six one-character fields at 94..99. Numbered
            ''' groups like this are separate named fields, not an array, so code that walks a group
            ''' must name each member. Adding a seventh member would shift every later position by
            ''' one.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaMStat_6() As Char
            ''' <summary>
            ''' The first of several five-member groups: PicaExem_1.._5 take 100..109, PicaExemA
            ''' 110..119 and PicaTaxCc 120..129, each member two characters wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExem_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExem_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExem_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExem_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExem_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExemA_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExemA_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExemA_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExemA_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaExemA_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaTaxCc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaTaxCc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaTaxCc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaTaxCc_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaTaxCc_5() As Char
            ''' <summary>
            ''' Two six-member groups of one-character fields follow: PicaExempt_1.._6 at 130..135
            ''' and PicaSpecRule_1.._6 at 136..141. They are wider by one member than the
            ''' five-member groups around them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaExempt_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaSpecRule_6() As Char
            ''' <summary>
            ''' Each member here is four characters. Worked example: PicaSpecAmt_1 starts at 142,
            ''' and member n starts at 142 + 4 × (n − 1), so PicaSpecAmt_5 is at 158..161.
            ''' PicaAtaxAmt repeats the pattern at 162..181.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSpecAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSpecAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSpecAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSpecAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSpecAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtaxAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtaxAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtaxAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtaxAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtaxAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAtaxDs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAtaxDs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAtaxDs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAtaxDs_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAtaxDs_5() As Char
            ''' <summary>
            ''' After the PicaAtaxDs group ends at 191, single fields resume at 192: PicaCheckSort1
            ''' at 192..195, PicaCheckSort2 at 196..199, PicaPcNo at 200..201, and so on through
            ''' PicaRetRate at 218..223.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaCheckSort1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaCheckSort2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaPcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaEicMethod() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaControlGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaRetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaRsAc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaRsGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaRetRate() As Char
            ''' <summary>
            ''' PicaRetMemberId is the second 20-character field, at 224..243.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend PicaRetMemberId() As Char
            ''' <summary>
            ''' PicaUserDefined_1.._5 are the only six-character group. They cover 244..273, with
            ''' member n at 244 + 6 × (n − 1).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaUserDefined_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaUserDefined_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaUserDefined_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaUserDefined_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PicaUserDefined_5() As Char
            ''' <summary>
            ''' From here, almost every field up to PicaPayLoc is four characters wide. PicaGross
            ''' starts at 274, PicaCarGross at 278, and the PicaImputedGross group at 282..301.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaCarGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaImputedGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaImputedGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaImputedGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaImputedGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaImputedGross_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiGross_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTsa_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTsa_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTsa_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTsa_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTsa_5() As Char
            ''' <summary>
            ''' PicaDefComp is a lone four-character field at 342..345, between the PicaTsa group
            ''' (322..341) and the PicaNtxGross group (346..365).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaDefComp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNtxGross_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNtxGross_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNtxGross_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNtxGross_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNtxGross_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiTax_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiTax_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiTax_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiTax_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTaiTax_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtax_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtax_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtax_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtax_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAtax_5() As Char
            ''' <summary>
            ''' PicaFicaGross through PicaSui are nine consecutive four-character fields covering
            ''' 406..441.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaFicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaMedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaMedicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSdiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSuiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaSui() As Char
            ''' <summary>
            ''' Three-member groups begin here. PicaRetSPaid_1.._3 is at 442..453, then PicaDed,
            ''' PicaEic and PicaNetPay at 454..465. PicaRetSTs is at 466..477, PicaRetSEmpr at
            ''' 478..489 and PicaRetSSubj at 490..501.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSPaid_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaDed() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaEic() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaNetPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSTs_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSEmpr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSEmpr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSEmpr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSSubj_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSSubj_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaRetSSubj_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaFicaEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaMediEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaPayLoc() As Char
            ''' <summary>
            ''' Six one-character fields, PicaStrsOption through PicaVersion, occupy 514..519.
            ''' PicaVersion sits at 519.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaStrsOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaPersOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaFicaOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaRegSup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaDefMediFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaVersion() As Char
            ''' <summary>
            ''' Twelve four-character fields, PicaAddRetSPaid_1 through PicaAddSuiGross, fill
            ''' 520..567. They have no gaps or padding between them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddRetSPaid_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddRetSPaid_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddRetSTs_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddRetSTs_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddFica() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddFicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddMedicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddMedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddSdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddSdiGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddSui() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAddSuiGross() As Char
            ''' <summary>
            ''' PicaBirthDate is at 568..571. It is followed by four one-character fields at
            ''' 572..575 and the two-character PicaDpoFlag at 576..577.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaBirthDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaTrs373b() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaRetOverride() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaBalOfContract() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PicaTaxCalcType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaDpoFlag() As Char
            ''' <summary>
            ''' PicaTermDate is at 578..581 and PicaHireDate at 582..585. PicaAnnTaxFactor is two
            ''' characters at 586..587, so the three audit fields that follow start at 588.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaTermDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaHireDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PicaAnnTaxFactor() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAuditDate() As Char
            ''' <summary>
            ''' PicaAuditTime is the last field, at 596..599, so the record totals 600 characters. A
            ''' field appended after it leaves all earlier positions unchanged. Inserting or
            ''' resizing any earlier field moves everything after it and breaks agreement with
            ''' existing 600-character data.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PicaAuditTime() As Char
        End Structure

    End Structure

End Class
