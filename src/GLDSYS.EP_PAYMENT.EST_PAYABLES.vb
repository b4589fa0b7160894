' Converts payment records between .NET structures and fixed-width character records. Inside
' EP_PAYMENT, the private QDBIStruct lays out each field as a fixed-length character array.
' AsString turns a record into a string by marshalling the structure to unmanaged memory and
' reading the bytes back, one character per byte. FromString goes the other way: it copies a
' string to unmanaged memory as ANSI and marshals it into a new structure. EST_PAYABLES holds
' decoded field values and uses GetSize to report the byte length of a record in either the QDBI
' layout or the HPStruct layout. Each method that can fail shows a message box and then throws an
' ApplicationException that carries the original message and stack trace.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure EP_PAYMENT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fixed-width record layout in which each field is a ByValArray of characters and its
        ''' SizeConst is the field's width. Fields sit in declaration order, so reordering or
        ''' resizing one shifts every later field in the record. At one byte per character the
        ''' widths add up to 257 bytes.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)>
            Friend RefDist As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RefYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend YrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateEnt As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Status As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DatePaid As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend WrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend InvDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)>
            Friend InvNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend Liq As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend Amount As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Batch As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Flag As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Hold As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)>
            Friend UTrate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend UAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend UOb4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend UOb2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Em1099 As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)>
            Friend ReconAmount As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend ReconObject As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)>
            Friend DiscountPct As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend OverrideTrans As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Velposted As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend DiscountFlag As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)>
            Friend Filler As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)>
            Friend ViVe As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)>
            Friend VeAddrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend PaymentDueDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)>
            Friend DescRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)>
            Friend SeqNo As Char()

            ''' <summary>
            ''' Produces one character per byte of the marshalled structure, so the string's length
            ''' equals Marshal.SizeOf of the structure. For ASCII content, passing the result to
            ''' FromString gives back the same field contents.
            ''' </summary>
            Friend Function AsString() As String
                Dim rtn As String

                Try
                    'create a structure and copy class values to string
                    Dim iISize As Integer = Marshal.SizeOf(Me)
                    ' The buffer covers the whole record, and Marshal.Copy fills every byte of it.
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrData As IntPtr = Marshal.AllocHGlobal(iISize)
                    ' The inner Finally releases the unmanaged block even when StructureToPtr or
                    ' Copy throws, so the outer Catch only has to report the error.
                    Try
                        Marshal.StructureToPtr(Me, ptrData, True)
                        Marshal.Copy(ptrData, ByteArray, 0, iISize)
                    Finally
                        Marshal.FreeHGlobal(ptrData)
                    End Try
                    'convert byte array to character string
                    rtn = ByteArrayToString(ByteArray)

                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it. The exception is then rethrown as
                    ' an ApplicationException whose text holds the original message and stack
                    ' trace, and the original is not attached as the inner exception.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return rtn
            End Function
            ''' <summary>
            ''' Builds and returns a new QDBIStruct from str. Me only supplies the size and the type
            ''' and is left unchanged. Characters beyond one record's length are ignored, because
            ''' PtrToStructure reads only one record's worth of bytes. For example, "ABC" is padded
            ''' with spaces to the full record, so RefDist comes back as "ABC" and every later field
            ''' as spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim rtn As QDBIStruct
                Try
                    'create a structure and copy a combined string into it
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The ANSI copy has one byte per character plus a terminating zero.
                    ' PtrToStructure reads a full record from it, so a shorter str is first
                    ' padded with spaces to a full record's worth of characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    ' Each field takes the next SizeConst bytes of the ANSI buffer, in declaration
                    ' order, so a character's position in str decides which field it lands in.
                    Dim rt As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return rt
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return rtn
            End Function
            ''' <summary>
            ''' Turns each byte into one character with Chr, so byte 65 becomes "A" and the string
            ''' is as long as the array. A Nothing array gives a string of spaces as long as the
            ''' shared sQDBIInt record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim rtn As String
                Try
                    Dim SIZE As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        rtn = New [String](Space(1), SIZE)
                    Else
                        Dim inputString As String = ""
                        For Each item As Byte In byteArray
                            ' Chr maps values 0 to 127 to the matching ASCII characters, while
                            ' higher values are decoded through the system's ANSI code page.
                            inputString += Chr(item).ToString
                        Next
                        rtn = inputString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return rtn
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, so each character takes two bytes. For
            ''' example, "AB" gives four bytes, unlike the one byte per character used by AsString
            ''' and FromString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim en As New System.Text.UnicodeEncoding()
                    Return en.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS" &
                            " and structure>EP_PAYMENT.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure EST_PAYABLES
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData get new instances only through the New(dummy) constructor. A value
        ''' made with Dim or New EST_PAYABLES() leaves both as Nothing, so code that reads them must
        ''' allow for that.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public RefDist As String
        Public RefYear As String
        Public No As String
        Public DiNo As String
        Public YrNo As String
        Public Reference As String
        ''' <summary>
        ''' Dates and amounts here are typed .NET values, not the fixed-width text fields of the
        ''' record layout.
        ''' </summary>
        Public DatePaid As Date
        Public DateStamp As Date
        Public VeNo As String
        Public Acctclass As String
        Public Amount As Double
        Public Status As String
        Public PaidAmt As Double
        Public DiscountPct As Double
        Public OverrideTrans As String
        Public Velposted As String
        Public DiscountFlag As String
        Public MapFlag As String
        Public AuditDate As Date
        Public AuditId As String
        Public AuditTime As Integer
        Public AuditSource As String
        Public PoRefDist As String
        Public PoRefYear As String
        Public PoNo As String
        Public MapAcctclass As String
        Public VeAddrNo As String
        Public Desc As String
        Public Rfu50 As String
        ''' <summary>
        ''' GetSize measures the two record layouts through these shared instances, and
        ''' ByteArrayToString also uses sQDBIInt to size its fallback string.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' dummy is never read. Calling this overload is what creates Tag and ExtraData, which a
        ''' parameterless New leaves as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the marshalled byte length of one record in the requested layout, measured with
        ''' Marshal.SizeOf on the shared instance of that layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim RetVal As Integer
            ' The string is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects
            ' the QDBI layout. Any other value, including Nothing or an empty string, gets the
            ' HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' With the QDBI layout this is the sum of the field widths, 257 bytes at one
                    ' byte per character.
                    RetVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>EST_PAYABLES.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>EST_PAYABLES.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    RetVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>EST_PAYABLES.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>EST_PAYABLES.  " &
                            "message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return RetVal
        End Function
    End Structure
End Class
