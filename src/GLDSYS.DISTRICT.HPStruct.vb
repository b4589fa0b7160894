' Declares HPStruct, a fixed-width record layout in which every field is a Char array sized by a
' ByValArray SizeConst, so one flat record of 556 character slots can be read into named fields
' and written back. No StructLayout attribute is given, so the structure keeps the default
' sequential layout. That makes declaration order the record order, and each field's offset is the
' sum of the SizeConst values declared before it. The values stay raw characters: nothing here
' trims, pads, parses or checks them. The type is Private inside DISTRICT, so only DISTRICT's own
' code can create or read it.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure DISTRICT
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct
            ''' <summary>
            ''' The SizeConst values only take effect when the structure goes through the interop
            ''' marshaller, for example Marshal.PtrToStructure or Marshal.StructureToPtr. A plain VB
            ''' assignment does not size or fill these arrays, and a newly declared HPStruct holds
            ''' Nothing in every field. When writing back, each array should have exactly its
            ''' SizeConst length, because an embedded array of the wrong length makes the conversion
            ''' fail. No sits at offset 0 and YrNo at 2, each two slots wide.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()
            ''' <summary>
            ''' Name takes slots 4 through 33, the widest field before the repeated groups. Any text
            ''' shorter than 30 characters still fills all 30 slots after marshalling, so whatever
            ''' padding the source record uses comes back with it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()
            ''' <summary>
            ''' Status1, Status2 and Status3 are three separate two-slot fields at offsets 34, 36
            ''' and 38, not an array. Code that loops over them has to name each field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status3 As Char()
            ''' <summary>
            ''' CollapseLevel at 40 and NoCollapseOption at 41 are one slot each, so a
            ''' single-character array is the smallest unit the layout uses. The two-slot GlDiNo and
            ''' ActbalFlag follow at 42 and 44.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend CollapseLevel As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend NoCollapseOption As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend GlDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ActbalFlag As Char()
            ''' <summary>
            ''' OveridePwd spans slots 46 through 53. Changing its SizeConst shifts every later
            ''' field by the same amount, starting with MappingBeg_1 at 54.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend OveridePwd As Char()
            ''' <summary>
            ''' The sixteen MappingBeg fields sit side by side at 54 + 2 × (n − 1) and end at 85.
            ''' All of MappingBeg_1 to _16 come before any MappingLen, so entries with the same
            ''' suffix are in separate blocks, not interleaved pairs. For example, MappingBeg_5
            ''' starts at 54 + 8 = 62.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingBeg_16 As Char()
            ''' <summary>
            ''' The MappingLen block repeats the shape of MappingBeg: sixteen two-slot fields at 86
            ''' + 2 × (n − 1), ending at 117. As a worked case, MappingLen_3 starts at 86 + 4 = 90,
            ''' which is 32 slots after MappingBeg_3 at 58. Every pair with the same suffix keeps
            ''' that 32-slot distance.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MappingLen_16 As Char()
            ''' <summary>
            ''' AcctTitle, AcctPreset and AcctPresetReq are three 46-slot blocks in a row at 118,
            ''' 164 and 210, so the last one ends at slot 255. They are the only fields wider than
            ''' Name.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)>
            Friend AcctTitle As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)>
            Friend AcctPreset As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=46)>
            Friend AcctPresetReq As Char()
            ''' <summary>
            ''' The next twelve two-slot fields run from FundLoc through UserLoc, at offsets 256,
            ''' 258 and so on up to 278. Function1 lands at 268. Their order here is their order in
            ''' the record, so reordering the declarations moves the data each one picks up.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FundLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SubfundLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Resource As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ProjectYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Program As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Subprogram As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Function1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ObjectLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SubobjectLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend School As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LocalLoc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend UserLoc As Char()
            ''' <summary>
            ''' FyNo at 280, AcctclassLen at 282, PseudocodeLen at 284 and AcNoFields at 286 close
            ''' the fixed header. Although the names read like counts and lengths, they are held as
            ''' raw characters. Any numeric value must be converted by the code that reads them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend FyNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcctclassLen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PseudocodeLen As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcNoFields As Char()

            ''' <summary>
            ''' From slot 288 on, the record holds ten blocks of sixteen fields each, suffixed _1 to
            ''' _16. The AcFieldId block uses four slots per entry, at 288 + 4 × (n − 1). For
            ''' instance, AcFieldId_16 starts at 348 and ends at 351.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AcFieldId_16 As Char()
            ''' <summary>
            ''' The AcFieldDelim block has sixteen single-slot entries at 352 + (n − 1), ending at
            ''' 367. AcFieldDelim_1 therefore comes directly after the last AcFieldId.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldDelim_16 As Char()
            ''' <summary>
            ''' The AcFieldLink block has sixteen two-slot entries at 368 + 2 × (n − 1), ending at
            ''' 399. AcFieldLink_10 starts at 368 + 18 = 386.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLink_16 As Char()
            ''' <summary>
            ''' The AcFieldSig block has sixteen single-slot entries at 400 + (n − 1), occupying
            ''' slots 400 through 415.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldSig_16 As Char()
            ''' <summary>
            ''' The AcFieldType block has sixteen single-slot entries at 416 + (n − 1), occupying
            ''' slots 416 through 431. Here Type is part of the field name, not a .NET type.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldType_16 As Char()
            ''' <summary>
            ''' The AcCountyControl block has sixteen single-slot entries at 432 + (n − 1),
            ''' occupying slots 432 through 447.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcCountyControl_16 As Char()
            ''' <summary>
            ''' The AcFyControl block has sixteen single-slot entries at 448 + (n − 1), occupying
            ''' slots 448 through 463. It is the last one-slot block before the two-slot
            ''' AcFieldStart and AcFieldLen blocks.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFyControl_16 As Char()

            ''' <summary>
            ''' The AcFieldStart block has sixteen two-slot entries at 464 + 2 × (n − 1), ending at
            ''' 495. As with the other blocks, the entry for a given suffix is found by its block
            ''' offset plus its index, not next to the other fields with that suffix.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldStart_16 As Char()
            ''' <summary>
            ''' The AcFieldLen block has sixteen two-slot entries at 496 + 2 × (n − 1), ending at
            ''' 527. AcFieldLen_n always sits 32 slots after AcFieldStart_n. For example,
            ''' AcFieldStart_2 is at 466 and AcFieldLen_2 at 498.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcFieldLen_16 As Char()

            ''' <summary>
            ''' The AcFieldBalsheet block has sixteen single-slot entries at 528 + (n − 1), ending
            ''' at 543, and it closes the repeated blocks. Adding a seventeenth entry to any block
            ''' would move this block and everything after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcFieldBalsheet_16 As Char()

            ''' <summary>
            ''' AuditDate, AuditTime and AuditId are four slots each, at 544, 548 and 552. They are
            ''' kept as characters, so no date or time conversion happens here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()
            ''' <summary>
            ''' AuditId is the last field. It ends the record at 556 slots, the sum of every
            ''' SizeConst above: 54 for the leading fields, 64 for the two mapping blocks, 138 for
            ''' the three wide account fields, 32 for the twelve two-slot fields and the four header
            ''' fields, 256 for the ten repeated blocks and 12 for the audit fields. A buffer used
            ''' with Marshal has to be at least this size in marshalled units.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()
        End Structure

    End Structure

End Class
