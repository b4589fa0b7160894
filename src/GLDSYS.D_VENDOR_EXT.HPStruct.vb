Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.DBAccess
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORFramework


Partial Public Class GLDSYS


    Partial Public Structure D_VENDOR_EXT
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Layout of one vendor extension record as the legacy database stores it, one byte per
        ''' Char field under ANSI marshaling. Fields are laid out in declaration order with no gaps,
        ''' so the whole record is 1154 bytes. Reordering, inserting or resizing a field moves every
        ''' later field and breaks reading of records already on file.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets follow from the sizes: VeeDist is at 0, VeeNo at 2, VeeDiNo at 8,
            ''' VeeBankTrType at 10, VeeBankAbaNo at 12, VeeBankAcctNo at 22 and VeeBankRfuFlag at
            ''' 40.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeDist() As Char '  10 District split (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeeNo() As Char '  10 Vendor number (6 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeDiNo() As Char '  10 District number (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeBankTrType() As Char '  12 Bank transfer type (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend VeeBankAbaNo() As Char '  13 Bank ABA number (10 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend VeeBankAcctNo() As Char '  14 Bank account number (18 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeBankRfuFlag() As Char '  15 Bank RFU flag (2 bytes)
            ''' <summary>
            ''' The three names, three titles and three departments take 270 bytes from offset 42,
            ''' in field order (all names first, then titles, then departments).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_1() As Char '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_2() As Char '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_3() As Char '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_1() As Char '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_2() As Char '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_3() As Char '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_1() As Char '  22 Contact department (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_2() As Char '  22 Contact department (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_3() As Char '  22 Contact department (30 bytes)
            ''' <summary>
            ''' The eighteen phone fields take 432 bytes from offset 312.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_1() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_2() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_3() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_4() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_5() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_6() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_7() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_8() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_9() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_10() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_11() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_12() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_13() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_14() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_15() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_16() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_17() As Char '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_18() As Char '  23 Contact phone / fax number (24 bytes)
            ''' <summary>
            ''' The e-mail fields start at offset 744 and the web page fields at 894, each group 150
            ''' bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_1() As Char '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_2() As Char '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_3() As Char '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_1() As Char '  25 Contact web page address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_2() As Char '  25 Contact web page address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_3() As Char '  25 Contact web page address (50 bytes)
            ''' <summary>
            ''' There are twelve one-byte contact flags, at offsets 1044 to 1055.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_1() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_2() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_3() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_4() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_5() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_6() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_7() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_8() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_9() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_10() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_11() As Char '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_12() As Char '  26 Contact RFU flag (1 bytes)
            ''' <summary>
            ''' VeeRfu is at 1056, and the audit date, ID and time at 1106, 1110 and 1114.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeRfu() As Char '  90 Reserved for future use (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAuditDate() As Char '  97 Audit trail - last change date (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAuditId() As Char '  98 Audit trail - last change user ID (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAuditTime() As Char '  99 Audit trail - last change military time HHMM (4 bytes)
            ''' <summary>
            ''' The nine category fields fill offsets 1118 to 1153, the last bytes of the 1154-byte
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_1() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_2() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_3() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_4() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_5() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_6() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_7() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_8() As Char '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_9() As Char '  AddtlCategory (4 bytes)
            ''' <summary>
            ''' Turns this record into a flat string of exactly Marshal.SizeOf(Me) characters, one
            ''' per marshaled byte, in field order.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim bytLen As Integer
                    ' The length comes from the marshaled layout, not from the managed fields, so
                    ' it always matches the record size.
                    bytLen = Marshal.SizeOf(Me)
                    Dim ar(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytLen)
                    Try
                        ' Each Char array is written as its fixed number of ANSI bytes at its offset
                        ' in the unmanaged block.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ar, 0, bytLen)
                    Finally
                        ' The block is released only after Marshal.Copy has taken the bytes. Freeing
                        ' it earlier would copy from released memory.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(ar)
                Catch excp As Exception
                    ' The message box waits for the user before the exception is raised.
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    ' Callers get an ApplicationException whose text carries the original message
                    ' and stack trace. The original exception type is not kept.
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new HPStruct from a flat string and returns it. Me is not changed. A
            ''' shorter string is first padded with spaces to the record size (1154
            ''' characters), because PtrToStructure reads that many bytes from the converted
            ''' copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim bytLen As Integer
                    bytLen = Marshal.SizeOf(Me)
                    ' The string is copied as one byte per character in the system ANSI code page,
                    ' plus a terminating zero byte.
                    Dim intptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(bytLen)))
                    ' Each field is filled from its offset, for example VeeNo from characters 3 to
                    ' 8 of the string.
                    Dim hp2 As HPStruct = DirectCast(Marshal.PtrToStructure(intptr, Me.[GetType]()), HPStruct)
                    ' This must follow PtrToStructure, because the unmanaged copy is the source
                    ' the fields are read from.
                    Marshal.FreeHGlobal(intptr)
                    FromString = hp2
                Catch excp As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character, so the string has the same length as the array.
            ''' Values 0 to 127 come out as ASCII. Chr maps values 128 to 255 through the current
            ''' ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim intSize As Integer
                    ' This size sets the length of the blank result returned for a Nothing array.
                    intSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a string of spaces of that size rather than an
                        ' empty string, so fixed-position reads still find every field.
                        ByteArrayToString = New [String](Space(1), intSize)
                    Else
                        Dim caStringBuilder As New StringBuilder()
                        For Each intByte As Byte In byteArray
                            ' Chr receives a value from 0 to 255, so every byte converts without
                            ' error.
                            caStringBuilder.Append(Chr(intByte))
                        Next
                        ByteArrayToString = caStringBuilder.ToString()
                    End If
                Catch excp As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16, so the result has two bytes per character ("AB" gives 4
            ''' bytes). This is not the inverse of ByteArrayToString, which maps one byte to one
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    StringToByteArray = encoding.GetBytes(str)
                Catch excp As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Same record in the other layout, with different widths. VeeDist is 3 bytes, there is
            ''' no VeeDiNo, and each audit field is 8 bytes, giving 1165 bytes in total. Its strings
            ''' are not interchangeable with HPStruct strings.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VeeDist() As Char   '  10 District split (3 bytes)
            ''' <summary>
            ''' Offsets here are VeeNo at 3, VeeBankTrType at 9, VeeBankAbaNo at 11, VeeBankAcctNo
            ''' at 21, VeeBankRfuFlag at 39 and the contact names from 41.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeeNo() As Char   '  10 Vendor number (6 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeBankTrType() As Char   '  12 Bank transfer type (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend VeeBankAbaNo() As Char   '  13 Bank ABA number (10 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend VeeBankAcctNo() As Char   '  14 Bank account number (18 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeeBankRfuFlag() As Char   '  15 Bank RFU flag (2 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_1() As Char   '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_2() As Char   '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactName_3() As Char   '  20 Contact name (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_1() As Char   '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_2() As Char   '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactTitle_3() As Char   '  21 Contact title (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_1() As Char   '  22 Contact department (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_2() As Char   '  22 Contact department (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeeContactDept_3() As Char   '  22 Contact department (30 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_1() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_2() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_3() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_4() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_5() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_6() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_7() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_8() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_9() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_10() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_11() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_12() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_13() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_14() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_15() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_16() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_17() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend VeeContactPhone_18() As Char   '  23 Contact phone / fax number (24 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_1() As Char   '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_2() As Char   '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactEmail_3() As Char   '  24 Contact e-mail address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_1() As Char   '  25 Contact web page address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_2() As Char   '  25 Contact web page address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeContactWebPage_3() As Char   '  25 Contact web page address (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_1() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_2() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_3() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_4() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_5() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_6() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_7() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_8() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_9() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_10() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_11() As Char   '  26 Contact RFU flag (1 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend VeeContactRfuFlag_12() As Char   '  26 Contact RFU flag (1 bytes)
            ''' <summary>
            ''' VeeRfu is at 1055. The audit date, ID and time follow at 1105, 1113 and 1121.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeeRfu() As Char   '  90 Reserved for future use (50 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeeAuditDate() As Char   '  97 Audit trail - last change date (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeeAuditId() As Char   '  98 Audit trail - last change user ID (8 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeeAuditTime() As Char   '  99 Audit trail - last change military time HHMM (8 bytes)
            ''' <summary>
            ''' The nine category fields fill offsets 1129 to 1164.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_1() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_2() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_3() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_4() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_5() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_6() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_7() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_8() As Char   '  AddtlCategory (4 bytes)
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VeeAddtlCategory_9() As Char   '  AddtlCategory (4 bytes)
            ''' <summary>
            ''' Produces a 1165-character string, using the same steps as the HPStruct version.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim bytLen As Integer
                    bytLen = Marshal.SizeOf(Me)
                    Dim ar(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(bytLen)
                    Try
                        ' The fields are written at the offsets of this layout, so the same data lands
                        ' at different positions than in HPStruct.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ar, 0, bytLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(ar)
                Catch excp As Exception
                    ' The message text names D_VENDOR_EXT and does not say which of the two
                    ' layouts failed.
                    MsgBox("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "GLDSYS" & " and structure>" & "D_VENDOR_EXT" & ".  message>" & excp.Message.ToString & "<stacktrace>" & excp.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

End Class
