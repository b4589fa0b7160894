Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Partial Public Class STRSYS
    Partial Public Structure STOCK
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Sequential layout with the default ANSI char set makes each Char one byte, so field
        ''' order is byte order. For example, DiNo is bytes 0-2, WhNo 3-4, YrNo 5-8 and No 9-14.
        ''' Moving a field or changing a SizeConst shifts every field after it.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend No() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ScNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend WlNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_1() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_2() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_3() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_4() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_5() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_6() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_7() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_8() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_9() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AddWlNo_10() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Desc() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend DescShort() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UnitIssue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend UnitOrder() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RatioUoo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RatioUoi() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CatFlag() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ReOrder() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MaxOnhand() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LowIssue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend HighIssue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MaxIssue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MaxIbissue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MaxOborder() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend InitInventory() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend InitValue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend InitAup() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Adjustments() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Credits() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Orders() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ReceiptsUoo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ReceiptsUoi() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Damaged() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend OnOrder() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend OnBorder() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Issued() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend IssuedBissue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AddWhSurcharge() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AddScSurcharge() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AddSkSurcharge() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend SurchgPer() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RestockFee() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RestockFeeInd() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CalcCup() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ScAcct() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend AvgUnitPrice() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ChgUnitPrice() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastOrderDate() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LastOrderPrice() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend LastRecDate() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend LastRecPrice() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LastPoNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LastVendor() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EndInventory() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EndValue() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EncIssues() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EncBissues() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Cancelled() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateUsed() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdUse() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend LastTransType() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend LastTransNo() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PriorFyNetIssues_1() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PriorFyNetIssues_2() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PriorFyNetIssues_3() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PriorFyNetIssues_4() As Char ' IsProperty Defaultvalue(" ")
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PriorFyNetIssues_5() As Char ' IsProperty Defaultvalue(" ")


            ''' <summary>
            ''' Packs the fields, in declared order, into one string with one character per record
            ''' byte. The fields add up to 741 bytes, so a full record gives a 741-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tmpSize As Integer = Marshal.SizeOf(Me)
                    Dim tmpBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim tmpPtr As IntPtr = Marshal.AllocHGlobal(tmpSize)
                    Try
                        Marshal.StructureToPtr(Me, tmpPtr, True)
                        Marshal.Copy(tmpPtr, tmpBytes, 0, tmpSize)
                        ' The block must be freed before returning, because nothing else holds the
                        ' pointer once this method exits.
                    Finally
                        Marshal.FreeHGlobal(tmpPtr)
                    End Try
                    Return ByteArrayToString(tmpBytes)
                Catch ex As System.Exception
                    ' The message box blocks until the user closes it, and only then is the
                    ' exception raised. The original exception is not attached as an inner
                    ' exception. Only its message and stack trace survive, inside the new message
                    ' text.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Me is used only for its type. The parsed record comes back as a new value and the
            ''' current one is left as it is.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structSize = Marshal.SizeOf(Me)
                    ' Each character becomes one byte in the system ANSI code page, with a null
                    ' added at the end. This matches the one-byte-per-Char layout.
                    Dim tmpPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
                    ' The read always takes the full record size from the block. A shorter
                    ' string is therefore first padded with spaces to as many characters as
                    ' the record has bytes, and characters past that are ignored.
                    Dim x = DirectCast(Marshal.PtrToStructure(tmpPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(tmpPtr)
                    Return x
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The blank-record length comes from the stock QDBI record, not from the
                    ' length of the array passed in.
                    Dim tmpSize As Integer = Marshal.SizeOf(STRSYS.STOCK.sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array gives a record-length string of spaces. This matches the
                        ' space default noted on each field.
                        Return New String(CChar(Space(1)), tmpSize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each byteElement As Byte In byteArray
                            ' Each byte maps to exactly one character, so the string length stays
                            ' equal to the byte count. Zero bytes are kept as null characters, not
                            ' dropped.
                            sb.Append(Chr(byteElement))
                        Next
                        Return sb.ToString()
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 encoding gives two bytes per character. Its output is twice as long
                    ' as the string AsString builds and does not follow the one-byte field layout.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

        End Structure

    End Structure
End Class
Partial Public Class STRSYS
    Partial Public Structure STOCK_CLASS
        Implements IMasterfileRetriever
        Public Tag As Object
        ''' <summary>
        ''' Set only by the constructor that takes the dummy argument; otherwise it stays Nothing
        ''' until assigned.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ' Key Field
        Public DiNo As String  ' Department Number
        Public WhNo As String  ' Warehouse Number
        Public No As String  ' ABBREVIATION
        ' End Key Fields
        Public DistNo As String  ' Distributor Number
        Public Name As String  ' CUSTOMER OR VENDOR NAME
        Public NameAbbr As String  ' NAME ABBREVIATION
        Public AddSurcharge As String  ' INDICATES A FREIGHT SURCHARGE IS SUPPOSED TO BE APPLIED.  N/A IF WH-ADD-SURCHARGE = "NO"
        Public SurchgPer As Double  ' PER CENT AMOUNT TO BE ADDED FOR THE INDICATED WH OR SC ADD-SURCHARGE
        Public ScAcctclass As String  ' ACCT CLASS ASSIGNED TO AN SC FREIGHT ACCOUNT NO.
        Public RestockFee As Double  ' NON-ZERO VALUE INDICATES A RESTOCK FEE SHOULD BE ADDED.  IF SO-RESTOCK-FEE IND = "N" THE FEE IS AMOUNT
        Public RestockFeeInd As String  ' INDICATES THE SO-RESTOCK-FEE REPRESENTS EITHER A $ OR % FIGURE.  DEFAULTS TO $
        Public RfAcctclass As String  ' ACCT CLASS ASSIGNED TO THE RESTOCK FEE ACCT.  LEFT JUSTIFIED
        Public DateAdded As DateTime  ' DATE RECORD CREATED
        Public DateChged As DateTime  ' DATE RECORD LAST CHANGED
        Public OprIdAdd As String  ' OPERATOR ID OF WHO FIRST ADD'D RECORD
        Public OprIdChg As String  ' OPERATOR ID OF WHO LAST CHANGED RECORD
        Public TimeStamp As Integer  ' NO LONGER USED
        Public Rfu As String
        ''' <summary>
        ''' These shared instances exist so Marshal.SizeOf has an instance to measure. Both are
        ''' created once for the type and shared by every record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the unused argument exists only
        ''' to allow this constructor. A STOCK_CLASS created with plain New or by default has Tag
        ''' and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the
        ''' QDBI size. Any other value, including an empty string or Nothing, gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(STRSYS.STOCK_CLASS.sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try
                    ' An unrecognised format name falls through to here, not to an error, so a
                    ' misspelled "QDBI" silently gives the HP size.
                    Return Marshal.SizeOf(STRSYS.STOCK_CLASS.sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STOCK_CLASS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
        End Function
    End Structure

End Class
