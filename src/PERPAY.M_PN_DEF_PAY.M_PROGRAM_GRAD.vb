' Defines two payroll master-file structures inside PERPAY and the code that turns a fixed-width
' record into a flat string and back. M_PN_DEF_PAY holds a private record type whose character
' fields are laid out one after another in declaration order. AsString marshals a record to
' unmanaged memory, copies those bytes out and maps each byte to one character. FromString goes
' the other way: it pads the text, copies it to unmanaged ANSI memory and reads a new record from
' it. M_PROGRAM_GRAD carries per-instance Tag, ExtraData and IsDirty values and a shared GetSize
' that returns the marshaled width of its QDBI or HP layout by name. Each routine shows a message
' box before throwing an ApplicationException that carries the original message and stack trace as
' text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared

Partial Public Class PERPAY


#Region "Perpay Master Files"

    Partial Public Structure M_PN_DEF_PAY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' One fixed-width record whose marshaled form is the fields in declaration order, each
        ''' exactly its SizeConst wide, with no separators. The SizeConst values add up to 366
        ''' characters, so FromString and AsString depend on the order and widths. Inserting,
        ''' removing, reordering or resizing a field shifts the offset of every field after it.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' The record starts with SeqNo at offsets 0–1, followed by Yr at 2–5 and Paynam at
            ''' 6–11. For example, the string "01" passed to FromString fills SeqNo with "01" and
            ''' leaves every later field as spaces.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Yr() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Paynam() As Char

            'first set of XX_XX
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_1() As Char
            ''' <summary>
            ''' Ps_1 starts at offset 12 and each Ps slot is 6 wide, so Ps_2 starts at 18, and Ps_10
            ''' ends at offset 71.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_10() As Char
            '2nd section

            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_1() As Char 'D7 POTC
            ''' <summary>
            ''' PcNo_1 starts at offset 72 and each PcNo slot is 2 wide. The 100 slots fill offsets
            ''' 72 to 271, so PcNo_2 begins at 74 and PcNo_100 at 270.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_2() As Char 'D22 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_3() As Char 'D23 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_4() As Char 'D24 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_10() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_11() As Char 'D25 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_12() As Char 'D26 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_13() As Char 'D27 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_14() As Char 'D28 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_15() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_16() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_17() As Char 'D3 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_18() As Char 'D4 POTC
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_19() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_20() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_21() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_22() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_23() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_24() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_25() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_26() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_27() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_28() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_29() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_30() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_31() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_32() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_33() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_34() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_35() As Char 'PAY CODE
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_36() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_37() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_38() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_39() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_40() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_41() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_42() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_43() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_44() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_45() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_46() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_47() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_48() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_49() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_50() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_51() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_52() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_53() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_54() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_55() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_56() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_57() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_58() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_59() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_60() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_61() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_62() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_63() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_64() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_65() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_66() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_67() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_68() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_69() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_70() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_71() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_72() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_73() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_74() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_75() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_76() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_77() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_78() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_79() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_80() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_81() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_82() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_83() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_84() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_85() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_86() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_87() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_88() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_89() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_90() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_91() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_92() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_93() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_94() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_95() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_96() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_97() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_98() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_99() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_100() As Char

            '3rd section
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_1() As Char
            ''' <summary>
            ''' YrNo_1 starts at offset 272 and each YrNo slot is 4 wide, so the ten slots fill
            ''' offsets 272 to 311 and YrNo_2 begins at 276.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_2() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_3() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_4() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_5() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_6() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_7() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_8() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_9() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo_10() As Char

            ''' <summary>
            ''' Rfu fills offsets 312 to 341, between the YrNo block and the audit fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Rfu() As Char

            ''' <summary>
            ''' The three audit fields are 8 wide each: AuditId at 342–349, AuditDate at 350–357 and
            ''' AuditTime at 358–365, which ends the 366-character record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAsAttribute(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds the flat string for this record. It marshals the record into a temporary
            ''' unmanaged buffer, copies the buffer into a byte array and hands that array to
            ''' ByteArrayToString. The result therefore has one character for each marshaled byte,
            ''' in field order. Passing that string to FromString produces a record with the same
            ''' field contents.
            ''' </summary>
            Friend Function AsString() As String

                Dim intValue As Integer
                Dim bytArray As Byte()
                Dim p As System.IntPtr

                Try

                    ' The marshaled size is taken from the layout attributes, not from the current
                    ' array contents, so it is the same for every instance.
                    intValue = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' Sizes the managed array to exactly the marshaled length, so the Copy below
                    ' fills it completely and no trailing element is left unset.
                    ReDim bytArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)

                    ' This unmanaged buffer must be released with FreeHGlobal. The inner
                    ' Try/Finally below ensures that happens even when marshaling or copying
                    ' fails.
                    p = System.Runtime.InteropServices.Marshal.AllocHGlobal(intValue)

                    Try
                        ' Writes each fixed-size array field into the buffer at its own offset.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        System.Runtime.InteropServices.Marshal.Copy(p, bytArray, 0, intValue)
                    Finally
                        ' Runs on both success and failure, so the buffer allocated above is
                        ' released exactly once per call.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try

                    ' Turns each byte into one character, so the string length equals the byte
                    ' count.
                    AsString = ByteArrayToString(bytArray)

                Catch excep As Exception
                    ' The dialog is shown before the rethrow. A failure here therefore waits for
                    ' the user to dismiss it before the caller sees the exception.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    ' The caller receives an ApplicationException whose message embeds the
                    ' original message and stack trace. The original exception is not attached as
                    ' InnerException, so its type can only be read from this text.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Parses a flat string into a new record and returns it. Me is only used for its size
            ''' and type and is not modified, so callers must use the returned value. Field contents
            ''' come purely from character positions, as given in the offsets noted on the field
            ''' declarations.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim p As System.IntPtr
                Dim Dbi As QDBIStruct
                Dim o As Object
                Dim intValue As Integer

                Try

                    ' A shorter string is padded with spaces to one full record, because
                    ' PtrToStructure reads the whole marshaled size from the buffer. Characters past
                    ' that width are ignored.
                    intValue = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi converts each character to one byte in the system ANSI
                    ' code page. After padding to the record size, the buffer holds at least as
                    ' many bytes as PtrToStructure reads. A Nothing argument is passed through
                    ' unpadded rather than replaced by spaces.
                    p = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intValue)))
                    ' Reads the marshaled size of bytes starting at p and fills each array field
                    ' from its offset. The boxed result has to be unboxed on the next line.
                    o = System.Runtime.InteropServices.Marshal.PtrToStructure(p, Me.GetType)
                    ' Unboxes the value type that PtrToStructure produced, so Dbi holds its own
                    ' copy of the fields.
                    Dbi = CType(o, QDBIStruct)
                    ' The buffer is freed here, after the read has finished, because the record
                    ' was copied out of it on the lines above.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(p)

                    ' The function returns the local copy built above, not a reference into the
                    ' freed buffer.
                    FromString = Dbi

                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns bytes back into characters one for one. Chr maps bytes above 127 through the
            ''' system code page, which matches the ANSI conversion FromString uses in the other
            ''' direction. An empty array yields an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim b As Byte
                Dim s As System.Text.StringBuilder
                Dim intValue As Integer

                Try
                    ' The width used for the Nothing case comes from the shared sQDBIInt instance,
                    ' not from any argument, so every call gets the same fallback length.
                    intValue = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    ' For a missing array, the function returns a string of spaces as wide as that
                    ' record instead of throwing or returning Nothing.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), intValue)
                        Exit Function
                    End If

                    s = New System.Text.StringBuilder

                    ' Bytes are appended in array order, so byte n of the marshaled record becomes
                    ' character n of the string.
                    For Each b In byteArray
                        s.Append(Chr(b))
                    Next

                    ByteArrayToString = s.ToString

                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes a string as UTF-16. This is a different byte form from the
            ''' one-byte-per-character strings that AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    ' UnicodeEncoding with default settings writes two bytes per character, low
                    ' byte first, with no byte-order mark, so "AB" yields four bytes. A Nothing
                    ' argument makes GetBytes throw, and that is reported through the Catch below.
                    StringToByteArray = enc.GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" &
                        " and structure>" & "M_PN_DEF_PAY" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try

            End Function

        End Structure


    End Structure

    Partial Public Structure M_PROGRAM_GRAD
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are reference fields, so they stay Nothing in any instance built with
        ''' the default constructor. Only the String overload below gives them values.
        ''' </summary>
        Dim Tag As Object '           object tag
        Dim ExtraData As Dictionary(Of String, Object) '     object extradata

        ''' <summary>
        ''' A per-instance flag that no code shown here reads or sets.
        ''' </summary>
        Dim IsDirty As Boolean

        ''' <summary>
        ''' These shared instances exist only as arguments to Marshal.SizeOf in GetSize. Their field
        ''' values never matter, because size comes from the type's layout.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The string argument is never read. Calling this overload instead of the default
        ''' constructor is what gives Tag an object and ExtraData an empty dictionary.
        ''' </summary>
        Sub New(ByVal dummy As String)
            ' Chaining to the parameterless structure constructor first zeroes every field, and
            ' only then are the two reference fields assigned.
            Me.New()
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte width of one record for the named data format. It does this
        ''' by sizing a shared instance of the matching layout, so the answer depends on the type
        ''' and not on any data.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            Dim intValue As Integer

            ' Only a name that reads "QDBI" once trimmed and upper-cased selects the QDBI
            ' layout. Any other value, including Nothing or an empty string, falls through to
            ' the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This branch is taken for any casing and surrounding spaces of the name. For
                    ' example, " qdbi " is trimmed and upper-cased to "QDBI" and lands here.
                    intValue = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" &
                        " and structure>" & "M_PROGRAM_GRAD" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" &
                        " and structure>" & "M_PROGRAM_GRAD" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any other format name is sized as an HPStruct. This includes misspellings,
                    ' because there is no branch that rejects an unknown name.
                    intValue = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" &
                        " and structure>" & "M_PROGRAM_GRAD" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" &
                        " and structure>" & "M_PROGRAM_GRAD" & "." & "  message>" &
                        excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End If


            ' Because both branches rethrow on failure, this line is reached only with a size that
            ' Marshal.SizeOf actually computed.
            GetSize = intValue

        End Function


    End Structure


#End Region 'PerPay _Payroll Master files

End Class
