' Converts between a fixed-width text record and a nested structure whose fields are character
' arrays of set widths. The nested structure's marshalling attributes fix each field's width.
' Writing the structure to unmanaged memory therefore yields one flat record, and reading such
' memory back splits a record into fields. AsString copies the marshalled bytes out and turns each
' byte into a character; FromString copies a padded string into an ANSI buffer and reads the
' structure from it. Each failure is shown in a message box and then rethrown as an
' ApplicationException, while the interface method delegates to a two-argument FromString of the
' outer structure.
Imports LorroZo.TELTANORNetBase
Imports System
Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Class STRSYS

    Partial Structure STOCK
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Satisfies the interface by handing both arguments to the outer structure's two-argument
        ''' FromString; the nested structure's one-argument FromString below is a different method.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever _
        Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' Field order is the record layout: structures are marshalled sequentially and each field
        ''' takes exactly its SizeConst characters, so the widths add up to a 458-character record.
        ''' Inserting, removing or resizing a field shifts every later field's offset and changes
        ''' the size that AsString and FromString both take from Marshal.SizeOf.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiNo occupies record offsets 0–1, WhNo 2–3, YrNo 4–5 and No 6–11; the next group
            ''' (Dist, Whouse, Year) starts at 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Dist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Whouse As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Year As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SkWhNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend SkNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DistNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ScNo As Char()
            ''' <summary>
            ''' WlNo sits at offsets 32–39, and the ten eight-character AddWlNo fields that follow
            ''' fill offsets 40 through 119.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend WlNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AddWlNo_10 As Char()
            ''' <summary>
            ''' Desc spans offsets 120–159 and DescShort 160–183; FromString does no trimming, so
            ''' any filler characters inside these spans stay in the arrays.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)>
            Friend Desc As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)>
            Friend DescShort As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UnitIssue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend UnitOrder As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RatioUoo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RatioUoi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CatFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Status As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ReOrder As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxOnhand As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LowIssue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend HighIssue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxIssue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxIbissue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MaxOborder As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend InitInventory As Char()
            ''' <summary>
            ''' InitValue and InitAup are the first six-character fields after the run of
            ''' four-character counts, at offsets 244–249 and 250–255.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend InitValue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend InitAup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Adjustments As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Credits As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Orders As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ReceiptsUoo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend ReceiptsUoi As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Damaged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OnOrder As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OnBorder As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Issued As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend IssuedBissue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AddWhSurcharge As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AddScSurcharge As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AddSkSurcharge As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend SurchgPer As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend RestockFee As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RestockFeeInd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend CalcCup As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend ScAcct As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend AvgUnitPrice As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend ChgUnitPrice As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastOrderDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LastOrderPrice As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LastRecDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LastRecPrice As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LastPoNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LastVendor As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EndInventory As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend EndValue As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EncIssues As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend EncBissues As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Cancelled As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateAdded As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateChged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdAdd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdChg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TimeStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend DateUsed As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend OprIdUse As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend LastTransType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend LastTransNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PriorFyNetIssues_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PriorFyNetIssues_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PriorFyNetIssues_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PriorFyNetIssues_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PriorFyNetIssues_5 As Char()
            ''' <summary>
            ''' Rfu closes the record at offsets 438–457, which is why the marshalled width comes to
            ''' 458.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)>
            Friend Rfu As Char()
            ''' <summary>
            ''' Produces the record text by marshalling a boxed copy of this structure into
            ''' unmanaged memory and reading back one byte per record position, so the string length
            ''' equals Marshal.SizeOf, e.g. 458 characters for the layout above.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The byte array and the buffer are sized from the same SizeOf, so the Copy
                    ' below fills the array exactly, with nothing left over and no overrun.
                    Dim byt(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The buffer is unmanaged and is not reclaimed by the garbage collector, hence
                    ' the Finally that frees it whether or not marshalling succeeds.
                    Dim objPointer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(objSize)
                    Try
                        ' Writes each field's characters at its fixed offset in the buffer, one
                        ' byte per character under ANSI marshalling.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, objPointer, True)
                        Runtime.InteropServices.Marshal.Copy(objPointer, byt, 0, objSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(objPointer)
                    End Try
                    ' Runs only after the buffer is freed and works solely on the managed copy of
                    ' the bytes.
                    Return ByteArrayToString(byt)
                Catch ex As Exception
                    ' The error is shown interactively before rethrowing, so this path waits until
                    ' the message box is dismissed.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    ' The new exception carries the original message and stack trace only as text
                    ' inside its own message.
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Builds a new structure from record text; the fields of the instance it is called on
            ''' are never read, only its type and marshalled size, so any instance can serve as the
            ''' template.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim objSize As Integer = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing is passed through without padding, since calling PadRight on it
                    ' would throw; a string already at or past the record width is left unchanged
                    ' by PadRight.
                    Dim objPointer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
                    Dim objStr As New HPStruct
                    ' PtrToStructure reads one full record width from the start of the buffer. A
                    ' shorter string is therefore first padded with spaces to that many
                    ' characters; any characters past the record width are ignored. The result
                    ' comes back as Object and is unboxed on assignment.
                    objStr = Runtime.InteropServices.Marshal.PtrToStructure(objPointer, Me.GetType)
                    ' The buffer can be freed here because PtrToStructure has already copied the
                    ' characters into fresh managed arrays, so the returned value holds no
                    ' reference to the released memory.
                    Runtime.InteropServices.Marshal.FreeHGlobal(objPointer)
                    Return objStr
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to one character with Chr, keeping the array's order and length, so
            ''' 458 bytes become a 458-character string. A Nothing array instead gives a string of
            ''' spaces whose length is the marshalled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim str As String
                Try
                    Dim len As Integer = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If Not byteArray Is Nothing Then
                        Dim b As Byte
                        Dim sb As New StringBuilder
                        For Each b In byteArray
                            ' Chr accepts every value from 0 to 255 as a character code, so no
                            ' byte value can make this loop fail.
                            sb.Append(Chr(b))
                        Next b
                        str = sb.ToString
                    Else
                        ' Space(1) is a one-character string; the String constructor takes its
                        ' single space as the fill character and repeats it len times.
                        str = New String(Space(1), len)
                    End If
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding, which writes two bytes per character in little-endian
            ''' UTF-16 without a byte-order mark. A 458-character string would therefore give 916
            ''' bytes, twice the width of the one-byte-per-character record the other methods
            ''' handle.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'not used currently
                Try
                    Dim ascii As New System.Text.UnicodeEncoding()
                    Return ascii.GetBytes(str)
                Catch ex As Exception
                    ' A Nothing argument makes GetBytes throw, so that case also ends here, shown
                    ' in the message box and rethrown.
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STOCK.  message>" _
                    & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure
End Class
