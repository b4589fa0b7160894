' Converts the M_PN_DEF_PAY record between its structure form and a flat fixed-width string for
' the IMasterfileRetriever interface, whose two methods hand the work to AsString and FromString
' overloads that take the format string. The nested HPStruct holds the record as fixed-length
' character arrays, 332 characters in all. Its AsString marshals those fields into an unmanaged
' buffer, copies the bytes out and turns each byte into one character. Its FromString goes the
' other way: it pads the text to the record width, marshals it as ANSI bytes and reads the buffer
' back into a new HPStruct. Field order in HPStruct is the column order of the text, so reordering
' or resizing a field shifts every later column. Option Strict Off lets the Object from
' PtrToStructure and the String from Space(1) convert implicitly where they are assigned.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY


#Region "Structures - PN Def Pay"
    Partial Public Structure M_PN_DEF_PAY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Interface entry point for serializing. The obj argument is not read: the text is built
        ''' from this instance by the AsString overload that takes the format string, so callers get
        ''' this record's text whatever object they pass.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Passes the format string through unchanged, so any format handling happens in that
            ' AsString overload.
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Interface entry point for parsing. The result comes from the two-argument FromString
        ''' overload and is returned as IMasterfileRetriever, so callers must cast it back to
        ''' M_PN_DEF_PAY to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Flat record layout used for marshaling. Each field is a character array whose width is
        ''' fixed only by its SizeConst, and fields are laid out in declaration order with no gaps.
        ''' With one byte per character, SizeOf gives 2+2+6 + 10×6 + 100×2 + 10×2 + 30 + 3×4 = 332.
        ''' The arrays themselves are Nothing in a default instance until assigned or filled by
        ''' FromString. Inserting, removing or resizing any field moves every later column and
        ''' changes the record length the text format depends on.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' SeqNo takes offsets 0–1, Yr takes 2–3 and Paynam takes 4–9 of the flattened record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SeqNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Yr() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Paynam() As Char
            ''' <summary>
            ''' The ten Ps fields are 6 characters each, starting at offset 10, so Ps_n begins at 10
            ''' + 6×(n−1). For example, Ps_3 covers offsets 22–27 and Ps_10 covers 64–69.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend Ps_10() As Char
            ''' <summary>
            ''' The hundred PcNo fields are 2 characters each, starting at offset 70, so PcNo_n
            ''' begins at 70 + 2×(n−1). For example, PcNo_50 covers 168–169 and PcNo_100 covers
            ''' 268–269.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_10() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_11() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_12() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_13() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_14() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_15() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_16() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_17() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_18() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_19() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_20() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_21() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_22() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_23() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_24() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_25() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_26() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_27() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_28() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_29() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_30() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_31() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_32() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_33() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_34() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_35() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_36() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_37() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_38() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_39() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_40() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_41() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_42() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_43() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_44() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_45() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_46() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_47() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_48() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_49() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_50() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_51() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_52() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_53() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_54() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_55() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_56() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_57() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_58() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_59() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_60() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_61() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_62() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_63() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_64() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_65() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_66() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_67() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_68() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_69() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_70() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_71() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_72() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_73() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_74() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_75() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_76() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_77() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_78() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_79() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_80() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_81() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_82() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_83() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_84() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_85() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_86() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_87() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_88() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_89() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_90() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_91() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_92() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_93() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_94() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_95() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_96() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_97() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_98() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_99() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend PcNo_100() As Char
            ''' <summary>
            ''' The ten YrNo fields are 2 characters each, starting at offset 270, so YrNo_n begins
            ''' at 270 + 2×(n−1) and YrNo_10 covers 288–289.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_1() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_2() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_3() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_4() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_5() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_6() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_7() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_8() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_9() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo_10() As Char
            ''' <summary>
            ''' Rfu fills offsets 290–319.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend Rfu() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 characters each, at offsets 320–323, 324–327
            ''' and 328–331, which closes the record at 332.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds the fixed-width text of this record. It marshals the structure into unmanaged
            ''' memory, copies those bytes into a managed array and hands the array to
            ''' ByteArrayToString. With the layout above, the result is 332 characters, one per
            ''' marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                ' this will flatten the structure
                Dim retVal As String

                ' Any failure in marshaling or conversion lands in the Catch below. The Catch
                ' shows the error and rethrows, so the Return is reached only on success.
                Try
                    ' SizeOf boxes the current instance and measures its marshaled size, 332 for
                    ' this layout. The same figure sizes both the unmanaged buffer and the byte
                    ' copy.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' VB array bounds are upper indices, so SizeOf − 1 gives exactly SizeOf
                    ' elements: bArr(331) holds 332 bytes.
                    Dim bArr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    ' Allocate a pointer and copy it's content into a byte array
                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(iLen)
                    ' The inner Try/Finally frees the unmanaged buffer even when StructureToPtr or
                    ' Copy throws; the outer Catch then reports the error.
                    Try
                        ' Writes each field into the buffer at its layout offset, as bytes in the
                        ' ANSI character set used for structure marshaling.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pBuff, True)
                        ' Copies all iLen bytes out of unmanaged memory so the buffer can be
                        ' released before the string is built.
                        System.Runtime.InteropServices.Marshal.Copy(pBuff, bArr, 0, iLen)
                    Finally
                        ' FreeHGlobal pairs with the AllocHGlobal above. Once it runs, pBuff must
                        ' not be used again.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)
                    End Try

                    ' Convert to string (assume ANSI encoding).
                    retVal = ByteArrayToString(bArr)

                Catch excp As Exception
                    ' Shows the error interactively first, with the message and stack trace of the
                    ' underlying exception. The call blocks until the box is dismissed.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    ' Rethrows as ApplicationException with the same text. Only the message and
                    ' stack-trace text of the original exception are kept; its type is not passed
                    ' on as an inner exception.
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
                ' Holds the full record string here, since every failure path has already thrown.
                Return retVal
            End Function

            ''' <summary>
            ''' Parses a flattened record into a new HPStruct. The instance it is called on only
            ''' supplies the record size and the type to marshal, and it is left unchanged, so
            ''' callers must use the returned value. Each character array in the result is a new
            ''' array of its SizeConst length, decoded from the buffer bytes at that field's
            ''' offsets.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                ' this will create a structure from a 'flattened' string
                Dim retVal As HPStruct

                ' Errors from string conversion or PtrToStructure go to the Catch, which reports
                ' and rethrows.
                Try
                    ' Record width in bytes, 332 here. It is used as the padding target, so a
                    ' short input still fills every field.
                    Dim iLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts with the current ANSI code page and adds a
                    ' terminating null, so a 332-character string becomes 333 bytes. A shorter
                    ' string is first padded with spaces to the record width. Only the first
                    ' SizeOf(Me) bytes are read and anything after them is ignored.
                    Dim pBuff As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    ' Marshal string to structure.
                    retVal = System.Runtime.InteropServices.Marshal.PtrToStructure(pBuff, Me.GetType())
                    ' Releases the buffer from StringToHGlobalAnsi. This runs only when
                    ' PtrToStructure has returned normally.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pBuff)
                Catch excp As Exception
                    ' Same reporting pattern as AsString: a message box with the underlying
                    ' message and stack trace, then a rethrow.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    ' The caller receives an ApplicationException whose text names this structure
                    ' and the failing step.
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
                ' Returns the newly built record, reached only when parsing succeeded.
                Return retVal
            End Function

            ''' <summary>
            ''' Turns the marshaled bytes into text one character per byte, so the string length
            ''' equals the array length: 332 bytes give 332 characters. Chr maps each byte value to
            ''' a character, so zero bytes become Chr(0) rather than ending the string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                ' Converts the provided byte array to a string
                Dim retVal As String

                ' Failures, including any from the size lookup, are reported and rethrown by the
                ' Catch below.
                Try
                    ' The marshaled size of sHPInt is computed before the null test. It is used
                    ' only as the length of the fallback string.
                    Dim iSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    ' For a null array the result is a run of spaces instead of an error.
                    If byteArray Is Nothing Then
                        ' Space(1) returns the String " ", which Option Strict Off converts to the
                        ' Char ' '. The result is iSize spaces.
                        retVal = New String(Space(1), iSize)
                    Else
                        ' A StringBuilder keeps appending 332 single characters linear instead of
                        ' building a new string each time.
                        Dim sBuff As New System.Text.StringBuilder()
                        ' Keeps byte order, so the character at position n is the byte at record
                        ' offset n, which matches the field offsets listed on HPStruct.
                        For Each b As Byte In byteArray
                            sBuff.Append(Chr(b))
                        Next
                        ' Ends up with one character for each input byte.
                        retVal = sBuff.ToString()
                    End If
                Catch excp As Exception
                    ' Same report-then-rethrow pattern used by every helper in this structure.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    ' The thrown text repeats the message-box text, so logs and the dialog carry
                    ' the same details.
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
                ' Holds either the converted text or, for a null input, the space-filled fallback.
                Return retVal
            End Function

            ''' <summary>
            ''' Encodes text as UTF-16 little-endian, two bytes per character. A 332-character
            ''' record therefore gives 664 bytes, which is not the one-byte-per-character form that
            ''' ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' Converts the provided string to a byte array
                Try
                    ' UnicodeEncoding constructed with no arguments is little-endian, and GetBytes
                    ' does not add a byte-order mark.
                    Dim ue As New System.Text.UnicodeEncoding()
                    ' A null str makes GetBytes throw ArgumentNullException, which the Catch below
                    ' reports and rethrows as ApplicationException.
                    Return ue.GetBytes(str)
                Catch excp As Exception
                    ' Reports the encoding failure with its message and stack trace before
                    ' rethrowing.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                    ' Every path in this function either returns the encoded bytes or throws here.
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_PN_DEF_PAY.  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

#End Region

End Class
