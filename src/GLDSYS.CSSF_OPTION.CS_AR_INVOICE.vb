' Two record types of the GLDSYS class are declared here, each nested in a partial structure that
' implements TELTANORNetBase.IMasterfileRetriever. CSSF_OPTION carries a private fixed-width
' character layout. That layout turns itself into a string by marshaling through unmanaged memory,
' and it rebuilds a copy of itself from a string the same way. CS_AR_INVOICE holds an invoice row
' as ordinary managed fields and reports the byte length of a record layout chosen by format name.
' Each conversion routine that fails shows a message box and then throws an ApplicationException
' carrying the original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase.ModuleDefaults

Partial Public Class GLDSYS

#Region "Structure CSSF_OPTION"




    Partial Public Structure CSSF_OPTION
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Every field is a fixed-length character array marshaled in declaration order. The string
        ''' form is therefore one column per field, and resizing, reordering or inserting a field
        ''' shifts every later column. With one byte per character under the default ANSI
        ''' marshaling, the leading six fields take 3+3+50+4+4+4 = 68 positions. The 49 eight-wide
        ''' fields from Cash to GlNoEnd, PayAccrual, nine Rfu fields, the 40-wide Filler and AuditId
        ''' follow, for 588 in all.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' key = 'OP'
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Key() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend CssfDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend SuperName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AreaCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PersNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend StrsNo() As Char
            ''' <summary>
            ''' Cash starts at position 68, right after the six leading fields. Each following
            ''' eight-wide field starts 8 positions further on, so ApSetup starts at 76.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Cash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApSetup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApPaid() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ArSetup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ArPost() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FundBal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StoresBal() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AppCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ExpCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IncCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EncCtl() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Stores() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ArReserve() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PyLiab() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend StoresRcv() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApPaidAbate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ArPostAbate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayEncRsv() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApyEncRsv() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtLiabOb() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UtLiabSo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevCash() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlRBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlREnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlABeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlAEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlLBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlLEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlWBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlWEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IncBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IncEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ExpBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ExpEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApTrBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ApTrEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BenBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BenEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlBcBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlBcEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlAcBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlAcEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlNoBeg() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend GlNoEnd() As Char
            ''' <summary>
            ''' PAY-ACCRUAL (used by the CEA record)
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PayAccrual() As Char
            ''' <summary>
            ''' Rfu2 through Rfu10 still occupy eight positions each, so removing one would move
            ''' Filler and AuditId 8 positions earlier in the string.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Rfu10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            ''' <summary>
            ''' Function to return this structure as a string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' All fields are fixed-length, so this size is the same for every QDBIStruct
                    ' value, and the byte buffer with upper bound size minus one holds exactly
                    ' that many bytes.
                    Dim passedSize As Integer = Marshal.SizeOf(Me)
                    Dim pByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    'Memory allocation as per structure size.
                    Dim pMemoryAllocation As IntPtr = Marshal.AllocHGlobal(passedSize)
                    Try
                        ' StructureToPtr writes each array as SizeConst bytes into the block, and
                        ' Marshal.Copy moves them into the managed buffer. The Finally frees the
                        ' block on both the success path and the exception path.
                        Marshal.StructureToPtr(Me, pMemoryAllocation, True)
                        Marshal.Copy(pMemoryAllocation, pByteArray, 0, passedSize)
                    Finally
                        Marshal.FreeHGlobal(pMemoryAllocation)
                    End Try
                    ' One character is produced per byte, so character n of the result is byte n
                    ' of the layout.
                    Return ByteArrayToString(pByteArray)
                Catch ex As Exception
                    ' A failure blocks on a modal dialog before the caller sees the exception. The
                    ' ApplicationException keeps the original text and stack trace in its message,
                    ' but not the original exception object.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Function to return the string to the structure, this = frmString(string)
            ''' </summary>
            ''' <param name="str"></param>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' Me supplies only the size and type here. A new structure is returned and the
                    ' current one is left unchanged, so callers must assign the result, as in x =
                    ' x.FromString(s).
                    Dim passedSize As Integer = Marshal.SizeOf(Me)
                    ' The text is copied out as ANSI bytes plus a terminating zero. PtrToStructure
                    ' then reads the full record length from that buffer, so a shorter str is
                    ' padded with spaces to the record length first.
                    str = str.PadRight(passedSize)
                    ' StringToHGlobalAnsi converts through the system ANSI code page, so
                    ' characters outside it may not come back unchanged. A str longer than the
                    ' record is not cut, but only the first passedSize bytes are read.
                    Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(str)
                    ' PtrToStructure fills each array from consecutive slices of the buffer, for
                    ' example bytes 6 to 55 into SuperName.
                    Dim [structure] = CType(Marshal.PtrToStructure(pointer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(pointer)
                    Return [structure]
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shared function to allow other classes to ByteArray the Structure.
            ''' </summary>
            ''' <param name="byteArray"></param>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' A Nothing array still yields a full-width record made entirely of spaces,
                    ' sized from the shared layout instance.
                    Dim passedSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), passedSize)
                    End If
                    Dim byteBuilder As New System.Text.StringBuilder()
                    ' Chr maps each byte through the current ANSI code page, and bytes 0 to 127
                    ' keep their code points. An all-ASCII record therefore reads back as the same
                    ' text, and zero bytes appear as Chr(0) characters rather than being dropped.
                    For Each byteValue As Byte In byteArray
                        byteBuilder.Append(Chr(byteValue))
                    Next
                    Return byteBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Shared function to allow this structure to be returned as a ByteArray.
            ''' </summary>
            ''' <param name="str"></param>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding.GetBytes produces UTF-16 little-endian with no byte-order
                    ' mark, two bytes per character. For example, "OP" gives four bytes, low byte
                    ' first.
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>CSSF_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

#End Region


#Region "Structure CS_AR_INVOICE"


    Partial Public Structure CS_AR_INVOICE
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' ExtraData is a reference inside a value type, so copying the structure leaves both
        ''' copies sharing one dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so the ignored dummy argument
        ''' is what lets this constructor create Tag and ExtraData. A value made with New
        ''' CS_AR_INVOICE() or as an array element has both set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' For example, " qdbi " becomes "QDBI" and returns the QDBI layout size. "HP", "MPE" or an
        ''' empty string all return the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the match. Any other value, including
            ' Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on an instance measures its unmanaged layout, which is the
                    ' record length in that format, not the managed memory size.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CS_AR_INVOICE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


        Public IsDirty As Boolean
        Public CsiRefDist As String 'X(1)
        Public CsiRefYear As String 'X(1)
        ''' <summary>
        ''' The trailing picture clauses give each field's record width. S9(8) is a signed
        ''' eight-digit number that is held here as text.
        ''' </summary>
        Public CsiNo As String 'S9(8)
        Public CsiDiNo As String 'X(3)
        Public CsiYrNo As String 'X(2)
        Public CsiSeqNo As String 'X(3)
        ''' <summary>
        ''' The record carries this as eight characters, but here it is a Date, so an unset field
        ''' holds the Date default rather than blanks.
        ''' </summary>
        Public CsiDate As Date 'X(8) 
        Public CsiCustPo As String 'X(20)
        Public CsiCustNo As String 'X(5)
        Public CsiCustName As String 'X(20)
        Public CsiAcctclass As String 'X(2)
        ''' <summary>
        ''' V marks an implied decimal point that takes no position, so the picture holds nine
        ''' integer and two fraction digits, with magnitudes up to 999999999.99.
        ''' </summary>
        Public CsiAmount As Double 'S9(9)V9(2)
        Public CsiGlAcctclass As String 'X(6)
        Public CsiCurrYrFlag As String 'X(1)
        Public CsiPostType As String 'X(1)
        Public CsiAuditDate As Date 'X(8)
        Public CsiAuditId As String 'X(3)
        ''' <summary>
        ''' An unsigned six-digit field runs from 0 to 999999, which fits in an Integer.
        ''' </summary>
        Public CsiAuditTime As Integer '9(6) 'QDBI
        Public CsiMapFlag As String 'x(1)
        Public CsiAvail As String 'x(19)
        Public CsiMapAcctclass As String 'x(2)
        Public CsiRfu As String 'X(19) 'QDBI=54, MPE=70

    End Structure

#End Region

End Class
