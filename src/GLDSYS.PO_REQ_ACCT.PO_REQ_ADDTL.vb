Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
#Region "    PO_REQ_ACCT structure -"
    Partial Public Structure PO_REQ_ACCT
        Implements IMasterfileRetriever
        Partial Private Structure HPStruct
            ''' <summary>Return the byte array of the string.</summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives UTF-16 little-endian, two bytes per character with no
                    ' byte-order mark, so "AB" becomes 4 bytes. A Nothing argument throws inside
                    ' the Try and surfaces as an ApplicationException.
                    Return ((New System.Text.UnicodeEncoding).GetBytes(str))
                Catch ex As Exception
                    ' The user sees the message before the error is raised again. The new
                    ' exception carries the original message and stack trace only as text, not as
                    ' InnerException.
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' The field order and the SizeConst widths set the marshaled record, one byte per Char:
        ''' 3+4+6+4+4+8+16+16+8+8+8 = 85 bytes. Moving, adding or resizing a field shifts every
        ''' later offset. The widths in the summaries' picture clauses are not what gets marshaled.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>This holds data from jobs distribution numbers associated with the requisition.  Follows GL/PO/Jobs settings in Align config.     (X(2))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist As Char()
            ''' <summary>There can be program control via MAD statements in each of the alignment programs to perform different functions such as adding checks for budget accounting in GL, requiring the user to input a Net Amount in PO, and automatically assigning a Reference Serial Number in Jobs. (X(2))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear As Char()
            ''' <summary>This is the PO number to which the account is specified.    (X(6))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo As Char()
            ''' <summary>This is the line number within the requisition/purchase order to which a distribution is to take place.  It must equal a line number from the P.O. detail file.    (9(3))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo As Char()
            ''' <summary>There can be as many as ten offset accounts for each charge account listed on the requisition file.  It is assigned a 0 for the first line of accounting and is then numbered consecutively for each additional account.    (9(2))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AcctLine As Char()
            ''' <summary>This variable contains the percentage portion of the accounting line.  It is a two digit integer with maximum value of 99, the default is 00.    (99)</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Percent As Char()
            ''' <summary>This  variable contains the amount portion of the accounting line (IE: in the amount of $2500.00).    (S9(11)V9(2))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Amount As Char()
            ''' <summary>This variable represents the percentage of exception sales tax associated with the specific accounting entry.     not alpha-numeric    (S9(03)V9(04))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Tax As Char()
            ''' <summary>This specifies the date that the transaction took place, as a reference.    not alpha-numeric    (9(8))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate As Char()
            ''' <summary>This equals the system time (military) when the account record is set up.    not alpha-numeric    (9(6))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime As Char()
            ''' <summary>This is the initials of the person entering the sales tax change.    (X(8))</summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId As Char()
            ''' <summary>Return the string with the data in structure format.</summary>
            Friend Function AsString() As String
                Try
                    ' SizeOf(Me) boxes the structure and measures the marshaled layout, not
                    ' managed memory. nSize and the array length are the same value.
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    Dim bytes As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(nSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, nSize)
                        ' Marshal.Copy has already taken the bytes, so the block can be released
                        ' before the string is built.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>Set the structure from a string.</summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the ANSI code page plus
                    ' a terminating zero, so the block is Len(str)+1 bytes.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    ' PtrToStructure reads the full marshaled size from the block, so a shorter str
                    ' is first padded with spaces to that many characters, 85 for this layout.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' A Nothing result falls back to a default structure whose arrays are Nothing.
                    Dim s As QDBIStruct = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
                    ' PtrToStructure has already copied the data, so the returned structure holds
                    ' no reference to this block.
                    Marshal.FreeHGlobal(ptr)
                    Return s
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>Convert the structure data to a string.</summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim nSize As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A Nothing array yields a string of spaces as long as sQDBIInt's marshaled
                    ' size, rather than an empty string.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), nSize)
                    End If
                    Dim sbTemp As New System.Text.StringBuilder()
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 128 to 255 through the current ANSI code page, so the
                        ' characters for high bytes depend on the machine's settings. One
                        ' character is appended per byte, so an 85-byte record gives an
                        ' 85-character string.
                        sbTemp.Append(Chr(b))
                    Next
                    Return sbTemp.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>Return the byte array of the string.</summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This is the same UTF-16 conversion as in HPStruct, two bytes per character,
                    ' so a 6-character value gives 12 bytes.
                    Return ((New System.Text.UnicodeEncoding).GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_ACCT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure
#End Region
#Region "    PO_REQ_ADDTL structure -"
    Partial Public Structure PO_REQ_ADDTL
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>This holds data from jobs distribution numbers associated with the requisition.  Follows GL/PO/Jobs settings in Align config</summary>
        Public GlplRefDist As String
        ''' <summary>There can be program control via MAD statements in each of the alignment programs to perform different functions such as adding checks for budget accounting in GL, requiring the user to input a Net Amount in PO, and automatically assigning a Reference Serial Number in Jobs.</summary>
        Public GlplRefYear As String
        ''' <summary>This is the PO number to which the account is specified.</summary>
        Public GlplNo As String
        ''' <summary>This  variable specifies the date that the specific requisition is required.</summary>
        Public GlplDateRequired As DateTime
        ''' <summary>This variable is designed to hold the value 'x' in the event that there are multiple delivery dates on the requisition.</summary>
        Public GlplMultiDateFlag As String
        ''' <summary>This variable represents the possibility of an emergency requisition.  An 'x' in this variable indicates the possibility of an emergency requisition.</summary>
        Public GlplEmergency As String
        ''' <summary>This variable represents the possibility of an extra set of copies of the requisition for the routing to the print program.</summary>
        Public GlplExtraCopy As String
        ''' <summary>The code representing the billing and shipping terms of the particular requisition are represented by this variable.</summary>
        Public GlplTerms As String
        ''' <summary>The code representing the FOB point of the specific requisition appears in this variable.</summary>
        Public GlplFob As String
        ''' <summary>The commodity code assigned to a specific group appears in this variable.</summary>
        Public GlplGroup As String
        ''' <summary>This variable is used for identification under the extended security system contained in the Purchase Order program.  It is assigned to the requisition during input depending upon the group to which the particular requisition is assigned.</summary>
        Public GlplUser As String
        ''' <summary>This variable is used to identify particular needs of a vendor for the requisition.</summary>
        Public GlplVendorPerf As String
        ''' <summary>This variable represents a date concerning the error package.  It represents the date that the error was corrected.</summary>
        Public GlplMiscDate As DateTime
        ''' <summary>This variable is used to communicate a particular change in data to all departments involved.  It is a 4-character alphanumeric code set up in the Table Maintenance file.  The error record number is used to identify the error on which it was found.</summary>
        Public GlplMisc As String
        ''' <summary>This variable is free to be used by future developers, as many of the requisition support file variables include FILLER words for expansion needs.</summary>
        Public GlplRfu As String
        ''' <summary>This particular variable applies to the entire requisition.  It specifies the .date that the requisition was either entered or revised.</summary>
        Public GlplAuditDate As DateTime
        ''' <summary>This variable stems from the auditor's need to identify the individual who entered or revised the requisition.  The initials or code used for identification in Purchasing is used in this variable.</summary>
        Public GlplAuditId As String
        ''' <summary>This variable represents the time at which the requisition was either entered or revised.</summary>
        Public GlplAuditTime As Integer
        ''' <summary>
        ''' These buffers are shared by every PO_REQ_ADDTL. AsString fills one of them and
        ''' serializes it, and GetSize measures them, so the sizes do not depend on any instance.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so the argument only selects this
        ''' constructor. A default instance leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>Return the size of the record in the given data format.</summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This comparison applies the same Trim and UCase as AsString, so both choose the
            ' same layout for a given format name.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
        ''' <summary>Return the record as a string in the given data format.</summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Case and surrounding blanks are ignored. Any value other than QDBI, including an
            ' empty string, selects the HP layout.
            Dim sFormat As String = Trim(UCase(DataFormatString))
            If sFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        ' A Nothing field is written as blanks of the field width. PadRight only
                        ' lengthens, so a short value such as "7" becomes "7  ", while a longer
                        ' one is passed on at full length.
                        If GlplRefDist IsNot Nothing Then
                            ' In the QDBI layout this field is 3 wide and goes through
                            ' InflateString with "0". The HP layout below writes it 2 wide as
                            ' plain text.
                            .GlplRefDist = QSSHPNET.InflateString(GlplRefDist.PadRight(3), 3, "0", False)
                        Else
                            .GlplRefDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If GlplRefYear IsNot Nothing Then
                            ' The year is 4 wide here and converted with the "XXXX" picture. The
                            ' HP layout writes only 2 characters.
                            .GlplRefYear = QSSHPNET.VBStrToQDBIYear(GlplRefYear.PadRight(4), "XXXX")
                        Else
                            .GlplRefYear = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If GlplNo IsNot Nothing Then
                            .GlplNo = QSSHPNET.VBStrToHPStr(GlplNo.PadRight(6), 6)
                        Else
                            .GlplNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Dates are written as unsigned numbers in this layout. An unset DateTime
                        ' field is passed as DateTime.MinValue.
                        .GlplDateRequired = QSSHPNET.VBDateToHPUnsignedNum(GlplDateRequired)
                        If GlplMultiDateFlag IsNot Nothing Then
                            .GlplMultiDateFlag = QSSHPNET.VBStrToHPStr(GlplMultiDateFlag.PadRight(2), 2)
                        Else
                            .GlplMultiDateFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplEmergency IsNot Nothing Then
                            .GlplEmergency = QSSHPNET.VBStrToHPStr(GlplEmergency.PadRight(2), 2)
                        Else
                            .GlplEmergency = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplExtraCopy IsNot Nothing Then
                            .GlplExtraCopy = QSSHPNET.VBStrToHPStr(GlplExtraCopy.PadRight(2), 2)
                        Else
                            .GlplExtraCopy = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplTerms IsNot Nothing Then
                            .GlplTerms = QSSHPNET.VBStrToHPStr(GlplTerms.PadRight(20), 20)
                        Else
                            .GlplTerms = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If GlplFob IsNot Nothing Then
                            .GlplFob = QSSHPNET.VBStrToHPStr(GlplFob.PadRight(20), 20)
                        Else
                            .GlplFob = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If GlplGroup IsNot Nothing Then
                            .GlplGroup = QSSHPNET.VBStrToHPStr(GlplGroup.PadRight(12), 12)
                        Else
                            .GlplGroup = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If GlplUser IsNot Nothing Then
                            .GlplUser = QSSHPNET.VBStrToHPStr(GlplUser.PadRight(8), 8)
                        Else
                            .GlplUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If GlplVendorPerf IsNot Nothing Then
                            .GlplVendorPerf = QSSHPNET.VBStrToHPStr(GlplVendorPerf.PadRight(4), 4)
                        Else
                            .GlplVendorPerf = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .GlplMiscDate = QSSHPNET.VBDateToHPUnsignedNum(GlplMiscDate)
                        If GlplMisc IsNot Nothing Then
                            .GlplMisc = QSSHPNET.VBStrToHPStr(GlplMisc.PadRight(4), 4)
                        Else
                            .GlplMisc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If GlplRfu IsNot Nothing Then
                            .GlplRfu = QSSHPNET.VBStrToHPStr(GlplRfu.PadRight(4), 4)
                        Else
                            .GlplRfu = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .GlplAuditDate = QSSHPNET.VBDateToHPUnsignedNum(GlplAuditDate)
                        If GlplAuditId IsNot Nothing Then
                            .GlplAuditId = QSSHPNET.VBStrToHPStr(GlplAuditId.PadRight(8), 8)
                        Else
                            .GlplAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Unlike the strings, the integer time needs no Nothing check; 0 is passed
                        ' when unset.
                        .GlplAuditTime = QSSHPNET.VarToHPUnsignedNum(GlplAuditTime, 8, 0)
                    End With
                    ' This serializes the shared buffer just filled by the With block above.
                    Return sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' This layout writes no audit date, id or time. Only the fields below are set
                    ' before serializing.
                    With sHPInt
                        If GlplRefDist IsNot Nothing Then
                            .GlplRefDist = QSSHPNET.VBStrToHPStr(GlplRefDist.PadRight(2), 2)
                        Else
                            .GlplRefDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplRefYear IsNot Nothing Then
                            .GlplRefYear = QSSHPNET.VBStrToHPStr(GlplRefYear.PadRight(2), 2)
                        Else
                            .GlplRefYear = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplNo IsNot Nothing Then
                            .GlplNo = QSSHPNET.VBStrToHPStr(GlplNo.PadRight(6), 6)
                        Else
                            .GlplNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        ' Only the required date uses the COMP conversion in this layout. The misc
                        ' date keeps the unsigned-number form that QDBI also uses.
                        .GlplDateRequired = QSSHPNET.VBDateToCOMP(GlplDateRequired)
                        If GlplMultiDateFlag IsNot Nothing Then
                            .GlplMultiDateFlag = QSSHPNET.VBStrToHPStr(GlplMultiDateFlag.PadRight(2), 2)
                        Else
                            .GlplMultiDateFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplEmergency IsNot Nothing Then
                            .GlplEmergency = QSSHPNET.VBStrToHPStr(GlplEmergency.PadRight(2), 2)
                        Else
                            .GlplEmergency = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplExtraCopy IsNot Nothing Then
                            .GlplExtraCopy = QSSHPNET.VBStrToHPStr(GlplExtraCopy.PadRight(2), 2)
                        Else
                            .GlplExtraCopy = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If GlplTerms IsNot Nothing Then
                            .GlplTerms = QSSHPNET.VBStrToHPStr(GlplTerms.PadRight(20), 20)
                        Else
                            .GlplTerms = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If GlplFob IsNot Nothing Then
                            .GlplFob = QSSHPNET.VBStrToHPStr(GlplFob.PadRight(20), 20)
                        Else
                            .GlplFob = QSSHPNET.VBStrToHPStr(Space(20), 20)
                        End If
                        If GlplGroup IsNot Nothing Then
                            .GlplGroup = QSSHPNET.VBStrToHPStr(GlplGroup.PadRight(12), 12)
                        Else
                            .GlplGroup = QSSHPNET.VBStrToHPStr(Space(12), 12)
                        End If
                        If GlplUser IsNot Nothing Then
                            .GlplUser = QSSHPNET.VBStrToHPStr(GlplUser.PadRight(8), 8)
                        Else
                            .GlplUser = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If GlplVendorPerf IsNot Nothing Then
                            .GlplVendorPerf = QSSHPNET.VBStrToHPStr(GlplVendorPerf.PadRight(4), 4)
                        Else
                            .GlplVendorPerf = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .GlplMiscDate = QSSHPNET.VBDateToHPUnsignedNum(GlplMiscDate)
                        If GlplMisc IsNot Nothing Then
                            .GlplMisc = QSSHPNET.VBStrToHPStr(GlplMisc.PadRight(4), 4)
                        Else
                            .GlplMisc = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If GlplRfu IsNot Nothing Then
                            .GlplRfu = QSSHPNET.VBStrToHPStr(GlplRfu.PadRight(4), 4)
                        Else
                            .GlplRfu = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                    End With
                    ' This is the same shared-buffer serialization as in the QDBI branch.
                    Return sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_ADDTL.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
    End Structure
#End Region
End Class
