' Holds a fixed-width leave-group record layout, a private structure inside M_ABT_LV_GROUP whose
' Char array fields marshal one byte per character, along with helpers that convert it to and from
' a record string. A string enters through FromString, which copies it into unmanaged memory and
' lets the marshaller cut it into the fields in declaration order. AsString goes the other way: it
' marshals the fields back to bytes, and ByteArrayToString maps each byte to one character. Field
' order and SizeConst widths therefore define the record format, so moving or resizing any field
' shifts every later field. Each helper shows a message box on failure and then raises an
' ApplicationException, while M_ABT_ROLL_CODE keeps a record's values as ordinary .NET fields.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Class PERPAY

    Partial Public Structure M_ABT_LV_GROUP

        Implements IMasterfileRetriever

        '*****************************************************************************
        '*                                                                           *
        '* FILENAME             : M-ABT-LV-GROUP.CPY                                 *
        '*                                                                           *
        '* RECORD LENGTH        : 1500                                               *
        '*                                                                           *
        '* DESCRIPTION          : DATA DICTIONARY FOR LV-GROUPS - LEAVES            *
        '*                                                                           *
        '* ALTERNATE INDEXES    : ALT2                                               *
        '*                        ALT2-KEY = L-CODE,L-DI-NO                          *
        '*                                                                           *
        '*****************************************************************************

        Private Structure QDBIStruct
            ' FROM CPY: M-ABT-LV-GROUP.CPY

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend LvgDiNo() As Char
            ''' <summary>
            ''' LvgCode follows LvgDiNo with no padding between them, so a record string beginning
            ''' "001AB" gives LvgDiNo "001" and LvgCode "AB".
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgCode() As Char
            ''' <summary>
            ''' LvgName takes offsets 5 to 34; values shorter than 30 keep their trailing pad
            ''' characters, since nothing here trims them.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrName() As Char
            '* Hours per day for this leave code for part time employees   *
            '* would have this PI '99V99' or COMP for computer generated   *
            '* hours.
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend LvgHrsPerDay() As Char
            ''' <summary>
            ''' LvgHrsDysFlag closes the fixed head of the record, which is 3+2+30+8+5+2 = 50 bytes,
            ''' so the repeating groups below start at byte offset 50.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgHrsDysFlag() As Char
            ''' <summary>
            ''' The numbered fields stand in for an array, each a separate fixed-width member; the
            ''' ten bucket names take 300 bytes, offsets 50 to 349.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend LvgBucketName_10() As Char
            ''' <summary>
            ''' The ten 8-character abbreviated bucket names follow directly at offsets 350 to 429.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAbbrBcktName_10() As Char

            ''' <summary>
            ''' These groups repeat twelve times rather than ten, so SyFrom covers offsets 430 to
            ''' 453, 24 bytes in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyFrom_12() As Char

            ''' <summary>
            ''' SyTo_n sits 24 bytes after SyFrom_n, for example SyTo_1 at offset 454, and the group
            ''' ends at 477.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyTo_12() As Char

            ''' <summary>
            ''' SyCode runs from offset 478 to 501 and is the last of the twelve-entry groups.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_11() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgSyCode_12() As Char

            ''' <summary>
            ''' PaystubMap goes back to ten entries at offsets 502 to 521, and LvgPayRate takes 8
            ''' characters at 522 to 529.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgPaystubMap_10() As Char

            '*GROUP RATE APPLIES ONLY IF MULTIPLE CATEGORY PAYTYPES ARE     *
            '*RECORDED WITH THIS LBR CODE                                   *
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgPayRate() As Char

            '*CALC-VALUE =0 USE PAY RATE AS ENTERED.   <>0 @ PY 406         *
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_1() As Char
            ''' <summary>
            ''' The RcAcr group begins at offset 530; RcAcr, RcRes and RcBal are 20 bytes each and
            ''' together fill offsets 530 to 589.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcAcr_10() As Char
            ''' <summary>
            ''' RcRes_1 starts at offset 550, directly after RcAcr_10.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcRes_10() As Char
            ''' <summary>
            ''' RcBal_1 starts at offset 570.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcBal_10() As Char

            '*CALC-VALUE =8 TO PASS NEG BALANCE FLAG                        *
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_1() As Char
            ''' <summary>
            ''' The ten negative-flag entries occupy offsets 590 to 609.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgNegativeFlag_10() As Char

            ''' <summary>
            ''' The three audit fields are kept as raw 8-character text at offsets 610 to 633, and
            ''' nothing here parses them into a date or time.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LvgAuditTime() As Char
            ''' <summary>
            ''' LvgAutoDockFlag and the following LvgRfu are single characters at offsets 634 and
            ''' 635.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend LvgAutoDockFlag() As Char
            ' REDEFINES add-9s-to-sign 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend LvgRfu() As Char
            ''' <summary>
            ''' RcOvr is the last group at offsets 636 to 655, so the widths add up to 656 bytes
            ''' with one byte per Char; that is the Marshal.SizeOf used by every conversion below
            ''' and the length of the string AsString returns.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LvgRcOvr_10() As Char


            ''' <summary>
            ''' AsString builds one record string of exactly Marshal.SizeOf(Me) characters. It
            ''' marshals the structure into a temporary unmanaged buffer, copies those bytes into a
            ''' managed array and then turns each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    ' Copy the structure to an array of bytes
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The bound is SizeOf minus one because VB array bounds are upper indexes,
                    ' which gives exactly iSize elements for Marshal.Copy to fill.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrBuffer As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes in declaration
                        ' order, so the buffer holds the fields at the offsets noted on their
                        ' declarations.
                        Marshal.StructureToPtr(Me, ptrBuffer, True)
                        Marshal.Copy(ptrBuffer, byteArray, 0, iSize)
                    Finally
                        ' Freeing in Finally releases the buffer whether the marshal or the copy
                        ' succeeds or throws.
                        Marshal.FreeHGlobal(ptrBuffer)
                    End Try
                    ' byteArray is never Nothing here, so the returned string always has one
                    ' character per marshalled byte.
                    Return ByteArrayToString(byteArray)

                Catch ex As Exception
                    ' The message box appears before the exception is raised, so a failure
                    ' interrupts the user as well as the caller. The new ApplicationException
                    ' carries the original message and stack trace only as text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & _
                           ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" & _
                                         ex.Message.ToString & "<stacktrace>" & _
                                         ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' FromString returns a new QDBIStruct and leaves the instance it is called on
            ''' unchanged. The string is converted to ANSI, one byte per character at the same
            ''' position. Then Marshal.SizeOf(Me) bytes are read from its start, so a shorter
            ''' str is first padded with spaces to that many characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' A conversion failure is reported to the user and rethrown in the same way as in
                ' AsString.
                Try

                    ' iSize is the record length, so a 10-character input is padded with 646
                    ' spaces before conversion.
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ptrBuffer As IntPtr
                    ' StringToHGlobalAnsi allocates the buffer and adds a terminating null byte
                    ' after the text. Input longer than iSize is not cut, but only its first iSize
                    ' bytes reach the fields.
                    ptrBuffer = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' PtrToStructure creates a new structure by slicing the buffer into the Char
                    ' arrays in declaration order; for example, bytes 0 to 2 become LvgDiNo and
                    ' bytes 3 to 4 become LvgCode.
                    Dim [structure] As QDBIStruct = CType(Marshal.PtrToStructure(ptrBuffer, Me.GetType()), QDBIStruct)
                    ' The buffer can be freed here because PtrToStructure has already copied its
                    ' bytes into managed Char arrays.
                    Marshal.FreeHGlobal(ptrBuffer)
                    Return [structure]

                Catch ex As Exception
                    ' The caller receives an ApplicationException, not the original exception
                    ' type, so it cannot catch the specific marshalling error.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                ex.Message.ToString & "<stacktrace>" &
                                ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                            ex.Message.ToString & "<stacktrace>" &
                                            ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' ByteArrayToString widens each byte to one character with Chr, which maps through the
            ''' current ANSI code page; bytes below 128 keep their ASCII value and the length always
            ''' equals the array length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' iSize is used only in the Nothing case, where an all-space string of the
                    ' full record length is returned in place of data.
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-space string, converted here to the Char used as the
                        ' fill value.
                        Return New String(CType(Space(1), Char), iSize)
                    Else
                        ' Convert ANSI encoded bytes to a Unicode string.
                        Dim sBuilder2 As StringBuilder = New StringBuilder
                        Dim cCharacter As Byte
                        For Each cCharacter In byteArray
                            ' Bytes are appended in array order, so character n of the result
                            ' comes from byte n, which keeps the field offsets unchanged in the
                            ' string.
                            sBuilder2.Append(Chr(cCharacter))
                        Next
                        Return sBuilder2.ToString
                    End If

                Catch ex As Exception
                    ' As in the other helpers, the message box is shown before the wrapped
                    ' exception is thrown.
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                ex.Message.ToString & "<stacktrace>" &
                                ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                            ex.Message.ToString & "<stacktrace>" &
                                            ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' StringToByteArray uses UnicodeEncoding, so it yields two little-endian bytes per
            ''' character with no byte-order mark; for example, "AB" gives 41 00 42 00. This is not
            ''' the one-byte-per-character form that ByteArrayToString reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As UnicodeEncoding = New UnicodeEncoding
                    ' A Nothing str makes GetBytes throw, and the Catch below turns that into an
                    ' ApplicationException after showing a message box.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Errors from the encoding are reported and wrapped in the same way as in the
                    ' other helpers.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                ex.Message.ToString & "<stacktrace>" &
                                ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_LV_GROUP.  message>" &
                                            ex.Message.ToString & "<stacktrace>" &
                                            ex.StackTrace.ToString)
                End Try
            End Function

        End Structure 'QDBIStruct

    End Structure


    Partial Public Structure M_ABT_ROLL_CODE

        Implements IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are references, so copying this structure copies only the references,
        ''' and both copies then share the same object and dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' IsDirty is False in any new instance, including one made by the constructor below, which
        ''' does not set it.
        ''' </summary>
        Public IsDirty As Boolean


        ''' <summary>
        ''' The Roc fields hold plain .NET values rather than fixed-width Char arrays, so their
        ''' lengths are not limited here. RocAuditDate and RocAuditTime are typed as Date and
        ''' Integer rather than text.
        ''' </summary>
        Public RocDiNo As String
        Public RocCode As String
        Public RocName As String
        Public RocAbbrName As String
        Public RocAccrPerYr As String
        Public RocAuditId As String
        Public RocAuditDate As Date
        Public RocAuditTime As Integer

        ''' <summary>
        ''' Shared fields belong to the structure type rather than to each instance, so every
        ''' M_ABT_ROLL_CODE sees the same sHPInt and sQDBIInt values.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a dummy
        ''' argument whose value is ignored. An instance made with Dim or New M_ABT_ROLL_CODE()
        ''' skips this code and leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
