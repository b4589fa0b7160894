' Converts fixed-width records between marshaled structure layouts and strings, and declares a
' managed account-payable detail structure that reports record sizes by data format. For each
' layout, AsString copies the structure into a temporary unmanaged block, copies that into bytes,
' and maps each byte to one character. FromString reverses this by copying the text as ANSI bytes
' and reading the structure back at fixed offsets. D_AP_DETAIL keeps shared layout instances only
' so GetSize can measure them. Every method shows a message box on failure and then rethrows, so
' errors both block on the user and still propagate.
Imports System.Text
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    Partial Public Structure D_ACCT_SUM_RULE
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout keeps the fields in declaration order, and each ByValArray fixes a
        ''' field's width, so one record is 3+4+50+2+2+50+8+8+8 = 135 characters. Under the default
        ''' ANSI char set each Char takes one byte. Reordering, resizing or adding a field shifts
        ''' every later offset and changes the padding length FromString uses.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend AclDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AclYear() As Char
            ''' <summary>
            ''' Offsets follow from the widths: AclDist 0-2, AclYear 3-6, AclAcctclass 7-56,
            ''' AclSeqNo 57-58, AclRuleError 59-60, and AclRfu 61-110.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AclAcctclass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AclRuleError() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AclRfu() As Char
            ''' <summary>
            ''' The three audit fields fill the last 24 positions, 111-134, so a record string cut
            ''' short before 135 characters loses these first.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AclAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AclAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AclAuditTime() As Char
            ''' <summary>
            ''' The result's length equals the marshaled size, 135 here, because the byte array is
            ''' sized from Marshal.SizeOf and ByteArrayToString emits exactly one character per
            ''' byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim MyByteArray() As Byte
                Dim arrSize As Integer
                Try
                    arrSize = Marshal.SizeOf(Me)
                    ' The array and the unmanaged block share one size, so Marshal.Copy fills the
                    ' array exactly with no trailing slack.
                    ReDim MyByteArray(Marshal.SizeOf(Me) - 1)
                    Dim BufferPtr As IntPtr = Marshal.AllocHGlobal(arrSize)
                    Try
                        ' The Finally below frees the block even when StructureToPtr or Copy
                        ' throws, so a failed conversion does not hold unmanaged memory.
                        Marshal.StructureToPtr(Me, BufferPtr, True)
                        Marshal.Copy(BufferPtr, MyByteArray, 0, arrSize)
                    Finally
                        Marshal.FreeHGlobal(BufferPtr)
                    End Try
                    AsString = ByteArrayToString(MyByteArray)

                Catch ex As Exception
                    ' The message box is modal, so the call waits until a user dismisses it. The
                    ' ApplicationException then carries the original message and stack trace only
                    ' as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure parsed from str and leaves this instance unchanged, so
            ''' callers must use the return value. The text is copied out as ANSI bytes and read at
            ''' fixed offsets, so a shorter one is first padded with spaces to one full record.
            ''' Short fields keep their padding characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim TMPStruct As New QDBIStruct
                Dim size As Integer
                Try
                    size = Marshal.SizeOf(Me)
                    ' Nothing passes through unpadded, and StringToHGlobalAnsi returns a zero
                    ' pointer for it. Otherwise, for example, "001" becomes "001" plus 132 spaces,
                    ' so AclDist reads "001" and every other field reads spaces. Text longer than
                    ' 135 characters is copied whole, but only its first 135 bytes are read.
                    ' Characters outside the ANSI code page are converted before reading.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj = Marshal.PtrToStructure(ptr, TMPStruct.[GetType]())
                    ' PtrToStructure returns Nothing for a zero pointer, which happens only when
                    ' str is Nothing. This line then yields a default structure whose arrays are
                    ' all Nothing.
                    Dim s = If(obj Is Nothing, New QDBIStruct(), DirectCast(obj, QDBIStruct))
                    Dim TMPStruct2 As QDBIStruct = s
                    ' The block is freed only after PtrToStructure has copied the fields out of it
                    ' into managed memory.
                    Marshal.FreeHGlobal(ptr)
                    Return TMPStruct2
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps each byte through the system ANSI code page, so bytes 0-127 come back as
            ''' the same characters. Higher bytes depend on the machine's code page, so the round
            ''' trip with FromString is exact only where that page maps them back one to one.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim MyInt As Integer

                Try
                    MyInt = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is converted implicitly to a Char, so a Nothing input yields a
                        ' string of spaces as long as sQDBIInt's marshaled size.
                        Return New [String](Space(1), MyInt)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, so its output does not line up with the
            ''' one-byte-per-character offsets the marshaled layouts use. A Nothing str makes
            ''' GetBytes throw, which arrives at the caller as an ApplicationException.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As Encoding = New UnicodeEncoding()
                Try
                    '@ first we use the Unicode class to get the bytes
                    '@ of our string object

                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure HPStruct
            ''' <summary>
            ''' Same round trip as the QDBI version, but the byte count and so the string length
            ''' come from HPStruct's own marshaled size.
            ''' </summary>
            Friend Function AsString() As String
                Dim MyByteArray() As Byte
                Dim arrSize As Integer
                Try
                    arrSize = Marshal.SizeOf(Me)
                    ReDim MyByteArray(Marshal.SizeOf(Me) - 1)
                    Dim BufferPtr As IntPtr = Marshal.AllocHGlobal(arrSize)
                    '@ the above call allocates an unmanaged block of memory
                    '@ and stores the address in BufferPtr.  This address can only
                    '@ be used by other "unsafe" code.
                    Try
                        Marshal.StructureToPtr(Me, BufferPtr, True)
                        '@ here, the structure is loaded into the unmanaged block
                        Marshal.Copy(BufferPtr, MyByteArray, 0, arrSize)
                    Finally
                        Marshal.FreeHGlobal(BufferPtr)
                    End Try
                    '@ free the unmanaged memory, don't leak it!
                    AsString = ByteArrayToString(MyByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Like the QDBI version, this returns a new HPStruct read from the ANSI copy of str
            ''' and does not change this instance. A shorter input is first padded with spaces to
            ''' one full HP record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim TMPStruct As New HPStruct
                Dim size As Integer

                Try
                    ' The padding length is HPStruct's size, not 135, so a record string must
                    ' match the layout it is parsed with.
                    size = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim obj = Marshal.PtrToStructure(ptr, TMPStruct.[GetType]())
                    ' As in the QDBI version, a Nothing input reaches this default branch through
                    ' a zero pointer.
                    Dim s = If(obj Is Nothing, New HPStruct(), DirectCast(obj, HPStruct))
                    Dim TMPStruct2 As HPStruct = s
                    Marshal.FreeHGlobal(ptr)
                    Return TMPStruct2

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The empty-input fallback here is sized from sHPInt rather than sQDBIInt, so it
            ''' matches the HP layout's width.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim MyInt As Integer

                Try
                    MyInt = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New [String](Space(1), MyInt)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, unlike the one-byte ANSI path FromString
            ''' uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim enc As Encoding = New UnicodeEncoding()
                Try
                    '@ first we use the Unicode class to get the bytes
                    '@ of our string object
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS" + " and structure>" + "D_ACCT_SUM_RULE.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure D_AP_DETAIL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are not part of any record layout. Tag and ExtraData are
        ''' Nothing unless the structure is built through the String constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These fields hold a record in typed managed form. The string fields have no fixed width
        ''' here, so nothing in this structure limits their length to a layout's field size.
        ''' </summary>
        Public ApdtRefDist As String
        Public ApdtRefYear As String
        Public ApdtRefType As String
        Public ApdtNo As String
        Public ApdtDist As String
        Public ApdtYear As String
        Public ApdtType As String
        Public ApdtDiNo As String
        Public ApdtYrNo As String
        Public ApdtViDi As String
        Public ApdtViVe As String
        Public ApdtViInv As String
        ''' <summary>
        ''' Sequence number, amounts, rates and audit values are numeric or Date here, unlike the
        ''' character fields of the fixed layouts.
        ''' </summary>
        Public ApdtSeqNo As Integer
        Public ApdtDatePaid As Date
        Public ApdtWrNo As String
        Public ApdtAcctclass As String
        Public ApdtAmount As Double
        Public ApdtAddtlDesc As String
        Public ApdtCustomerAcct As String
        Public Apdt1099 As String
        Public ApdtUFlag As String
        Public ApdtDiscountFlag As String
        Public ApdtOverrideTrans As String
        Public ApdtRfuFlags As String
        Public ApdtUTrate As Double
        Public ApdtUAmount As Double
        Public ApdtUOb4 As String
        Public ApdtUOb2 As String
        Public ApdtDiscountPct As Double
        Public ApdtAuditDate As Date
        Public ApdtAuditId As String
        Public ApdtAuditTime As Integer
        Public ApdtRfu As String

        ''' <summary>
        ''' Shared instances are created once for the type and serve only as arguments to
        ''' Marshal.SizeOf, in GetSize and in the empty-input fallbacks.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless instance constructor, so this overload
        ''' exists to initialize Tag and ExtraData. The dummy value is ignored. A structure made
        ''' with New D_AP_DETAIL() or by default has both as Nothing, and reading ExtraData then
        ''' fails.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the marshaled byte length of one AP detail record in the given data format. The
        ''' name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any other
        ''' value, including Nothing or an empty string, gets the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The error text names GetSizeQDBI or GetSizeMPE so a report shows which
                    ' branch failed.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS" + " and structure>" + "D_AP_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS" + " and structure>" + "D_AP_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the fallback branch, so any unrecognized format string, including a
                    ' misspelled one, silently gets the HP size instead of an error.
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS" + " and structure>" + "D_AP_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS" + " and structure>" + "D_AP_DETAIL.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
