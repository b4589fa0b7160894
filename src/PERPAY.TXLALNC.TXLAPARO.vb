' Converts TXLAPARO values to and from fixed-width character records in two layouts. The
' 62-character layout is chosen when the format string, once trimmed and upper-cased, is QDBI;
' every other format gets the 46-character layout. The public AsString fills one of two shared
' private layout structures from the public fields through conversion helpers, marshals it to
' unmanaged memory and reads the bytes back as one character each. FromString copies the record
' into unmanaged ANSI memory, marshals it into the shared layout and converts each fixed field
' back. Because both layouts live in shared fields, every call overwrites state that all TXLAPARO
' values share, and TXLALNC carries the same record-to-string steps for its own QDBI layout.
Option Explicit On

#Region " Imports "

Imports System
Imports System.Text
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic
Imports LorroZo.TELTANORNetBase

#End Region

Partial Public Class PERPAY

#Region " Declarations "
    Partial Public Structure TXLALNC
        Implements IMasterfileRetriever
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Marshals this structure into a new unmanaged buffer of exactly Marshal.SizeOf(Me)
            ''' bytes and copies those bytes into a managed array. Each byte then becomes one
            ''' character, so the string length equals the marshaled size. The Finally frees the
            ''' buffer even when StructureToPtr or Copy throws.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRtn As String
                Try
                    Dim iSize As Integer
                    Dim byteArray As Byte()
                    Dim pStruct As IntPtr = Nothing
                    ' Get the size of this structure
                    iSize = Marshal.SizeOf(Me)
                    ' Create a byte array the size of this structure
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    ' Allocate some memory
                    pStruct = Marshal.AllocHGlobal(iSize)
                    ' Copy our structure to the memory
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        ' Copy from the pointer to our byte array
                        Marshal.Copy(pStruct, byteArray, 0, iSize)
                        ' Free our pointer
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    sRtn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' A failure shows a message box and is then rethrown as an
                    ' ApplicationException that carries the original message and stack trace only
                    ' as text. A caller that catches and reports the same way shows a second box
                    ' and wraps the error again.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sRtn
            End Function
            ''' <summary>
            ''' Builds a new structure from a record string and leaves this one unchanged; Me
            ''' supplies only the size and the type. A Nothing string skips the padding. When
            ''' marshalling yields no object, the default structure is returned, and its arrays are
            ''' Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retStruct As QDBIStruct
                Dim pStruct As IntPtr
                Dim tmpStruct As Object
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, the same mapping that Chr uses in ByteArrayToString, so reading and
                    ' writing share one character-to-byte rule.
                    pStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    tmpStruct = Marshal.PtrToStructure(pStruct, Me.GetType)
                    If tmpStruct Is Nothing Then
                        retStruct = New QDBIStruct
                    Else
                        retStruct = CType(tmpStruct, QDBIStruct)
                    End If
                    ' Freed only after PtrToStructure has copied the data out. The ByValArray
                    ' fields of the returned structure are new managed arrays, not views of this
                    ' buffer.
                    Marshal.FreeHGlobal(pStruct)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps bytes 0 to 127 to ASCII and higher values through the current ANSI code
            ''' page, one character per byte. A Nothing array instead gives a blank string as long
            ''' as the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim retStr As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is converted to its single character, a blank, which is then
                        ' repeated iSize times.
                        retStr = New String(CType(Space(1), Char), iSize)
                    Else
                        ' Create a string builder
                        Dim theChars As New StringBuilder
                        ' Loop through our byte array
                        For Each b As Byte In byteArray
                            theChars.Append(Chr(b))
                        Next
                        retStr = theChars.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retStr
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character, so the output is twice
            ''' the string length. AsString and FromString use one byte per character instead. A
            ''' Nothing str makes GetBytes throw, which lands in the handler below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLALNC.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure TXLAPARO
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor, so a TXLAPARO taken as a
        ''' default structure value leaves both Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' These five fields are what AsString writes and FromString reads. Tag, ExtraData and
        ''' IsDirty take no part in either record.
        ''' </summary>
        Public TxlaparoEffDate As Date
        Public TxlaparoAuditDate As Date
        Public TxlaparoAuditId As String
        Public TxlaparoComment As String
        Public TxlaparoEeRate As Double
        Public TxlaparoErRate As Double
        ''' <summary>
        ''' With no StructLayout attribute the fields are laid out in order with ANSI characters.
        ''' Each ByValArray Char therefore takes one byte, and the widths 4+4+4+30+2+2 add up to the
        ''' 46 that GetSize reports, with no padding between byte fields.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlaparoEffDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlaparoAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlaparoAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TxlaparoComment As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxlaparoEeRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend TxlaparoErRate As Char()
            ''' <summary>
            ''' Called by the public AsString right after it has filled every field of the shared
            ''' sHPInt. The 46 marshaled bytes become a 46-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRtn As String
                Try
                    Dim iSize As Integer
                    Dim byteArray As Byte()
                    Dim pStruct As IntPtr = Nothing
                    ' Get the size of this structure
                    iSize = Marshal.SizeOf(Me)
                    ' Create a byte array the size of this structure
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    ' Allocate some memory
                    pStruct = Marshal.AllocHGlobal(iSize)
                    ' Copy our structure to the memory
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        ' Copy from the pointer to our byte array
                        Marshal.Copy(pStruct, byteArray, 0, iSize)
                        ' Free our pointer
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    ' ByteArrayToString maps byte to character one to one, so the result has
                    ' exactly SizeOf(Me) characters.
                    sRtn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sRtn
            End Function
            ''' <summary>
            ''' A shorter str is first padded with spaces to a whole record of GetSize characters.
            ''' StringToHGlobalAnsi makes an ANSI copy with a trailing null, and PtrToStructure
            ''' reads SizeOf(Me) bytes from that copy into a new structure. That is why the buffer
            ''' can be freed straight afterwards.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim retStruct As HPStruct
                Dim pStruct As IntPtr
                Dim tmpStruct As Object
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    ' PadRight never shortens its input. A string longer than 46 characters passes
                    ' through whole, PtrToStructure takes only the first 46 bytes, and everything
                    ' after them is ignored.
                    pStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    tmpStruct = Marshal.PtrToStructure(pStruct, Me.GetType)
                    ' A Nothing str gives a zero pointer, and PtrToStructure then returns Nothing,
                    ' so the default HPStruct with Nothing arrays comes back. FreeHGlobal on that
                    ' zero pointer does nothing.
                    If tmpStruct Is Nothing Then
                        retStruct = New HPStruct
                    Else
                        retStruct = CType(tmpStruct, HPStruct)
                    End If
                    Marshal.FreeHGlobal(pStruct)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses the same byte-to-character mapping as the other layouts. Here the Nothing case
            ''' yields 46 blanks, the marshaled size of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim retStr As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        retStr = New String(CType(Space(1), Char), iSize)
                    Else
                        ' Create a string builder
                        Dim theChars As New StringBuilder
                        ' Loop through our byte array
                        For Each b As Byte In byteArray
                            theChars.Append(Chr(b))
                        Next
                        retStr = theChars.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retStr
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The 62-character layout differs from the HP one in its widths. The three leading
            ''' fields are 8 wide instead of 4 and the two rates 4 instead of 2, giving 8+8+8+30+4+4
            ''' = 62, while only the 30-character comment keeps its HP width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlaparoEffDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlaparoAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend TxlaparoAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend TxlaparoComment As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlaparoEeRate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend TxlaparoErRate As Char()
            ''' <summary>
            ''' Serializes the shared sQDBIInt after the public AsString has filled it, giving a
            ''' 62-character string.
            ''' </summary>
            Friend Function AsString() As String
                Dim sRtn As String
                Try
                    Dim iSize As Integer
                    Dim byteArray As Byte()
                    Dim pStruct As IntPtr = Nothing
                    ' Get the size of this structure
                    iSize = Marshal.SizeOf(Me)
                    ' Create a byte array the size of this structure
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)
                    ' Allocate some memory
                    pStruct = Marshal.AllocHGlobal(iSize)
                    ' Copy our structure to the memory
                    Try
                        Marshal.StructureToPtr(Me, pStruct, True)
                        ' Copy from the pointer to our byte array
                        Marshal.Copy(pStruct, byteArray, 0, iSize)
                        ' Free our pointer
                    Finally
                        Marshal.FreeHGlobal(pStruct)
                    End Try
                    sRtn = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sRtn
            End Function
            ''' <summary>
            ''' The caller assigns the result back to sQDBIInt, so after a read the shared instance
            ''' holds the parsed record until the next call replaces it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim retStruct As QDBIStruct
                Dim pStruct As IntPtr
                Dim tmpStruct As Object
                Try
                    Dim iSize As Integer
                    iSize = Marshal.SizeOf(Me)
                    ' A 40-character input is padded with 22 blanks to 62. The trailing fields,
                    ' rates included, are then read as blanks and not from memory past the string.
                    pStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    tmpStruct = Marshal.PtrToStructure(pStruct, Me.GetType)
                    If tmpStruct Is Nothing Then
                        retStruct = New QDBIStruct
                    Else
                        retStruct = CType(tmpStruct, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(pStruct)
                    Return retStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A Nothing array yields 62 blanks here, the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim retStr As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        retStr = New String(CType(Space(1), Char), iSize)
                    Else
                        ' Create a string builder
                        Dim theChars As New StringBuilder
                        ' Loop through our byte array
                        For Each b As Byte In byteArray
                            theChars.Append(Chr(b))
                        Next
                        retStr = theChars.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return retStr
            End Function
        End Structure
        ''' <summary>
        ''' Every TXLAPARO value goes through these two scratch instances, and so does every call to
        ''' AsString and FromString. Each call overwrites what the previous one left, and concurrent
        ''' calls use the same storage. GetSize also measures them.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' The argument is never read. A VB structure cannot declare a parameterless Sub New, so
        ''' this constructor is the way Tag and ExtraData get created, and FromString calls it with
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns 62 for "QDBI" and 46 for anything else, including Nothing. The argument is
        ''' trimmed and upper-cased first, as AsString and FromString do, so " qdbi" also gets
        ''' the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retVal As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the boxed instance gives the marshaled record size. It
                    ' does not give the managed size of a structure that holds array references.
                    retVal = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    retVal = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return retVal
        End Function
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim retStr As String
            ' Any other format selects the HP layout below, including an empty string, Nothing or
            ' a misspelt name, and that layout produces the 46-character record without any error.
            Dim sTmpDFString As String = Trim(UCase(DataFormatString))
            If sTmpDFString = "QDBI" Then
                Try
                    ' With on a shared field of structure type writes straight into that field, so
                    ' sQDBIInt.AsString below sees the new values. Writing through a copy of the
                    ' structure would lose them.
                    With sQDBIInt
                        .TxlaparoEffDate = VBDateToHPUnsignedNum(Me.TxlaparoEffDate)
                        .TxlaparoAuditDate = VBDateToHPUnsignedNum(Me.TxlaparoAuditDate)
                        ' PadRight only lengthens. A shorter ID is filled to 8 with blanks, a
                        ' longer one reaches VBStrToHPStr whole with width 8, and Nothing becomes
                        ' 8 blanks. The comment below follows the same rule with width 30.
                        If Me.TxlaparoAuditId IsNot Nothing Then
                            .TxlaparoAuditId = VBStrToHPStr(Me.TxlaparoAuditId.PadRight(8), 8)
                        Else
                            .TxlaparoAuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        If Me.TxlaparoComment IsNot Nothing Then
                            .TxlaparoComment = VBStrToHPStr(Me.TxlaparoComment.PadRight(30), 30)
                        Else
                            .TxlaparoComment = VBStrToHPStr(Space(30), 30)
                        End If
                        .TxlaparoEeRate = VarToHPUnsignedNum(Me.TxlaparoEeRate, 0, 4)
                        .TxlaparoErRate = VarToHPUnsignedNum(Me.TxlaparoErRate, 0, 4)
                    End With
                    ' Serializes the instance just filled. If the inner AsString fails, it has
                    ' already shown a box and thrown, so the handler below shows a second box and
                    ' wraps the error again.
                    retStr = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        ' The HP layout converts dates with VBDateToCOMP and rates with VarToCOMP,
                        ' and it pads the audit ID to 4 instead of 8. The comment stays at 30 in
                        ' both layouts.
                        .TxlaparoEffDate = VBDateToCOMP(Me.TxlaparoEffDate)
                        .TxlaparoAuditDate = VBDateToCOMP(Me.TxlaparoAuditDate)
                        If Me.TxlaparoAuditId IsNot Nothing Then
                            .TxlaparoAuditId = VBStrToHPStr(Me.TxlaparoAuditId.PadRight(4), 4)
                        Else
                            .TxlaparoAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        If Me.TxlaparoComment IsNot Nothing Then
                            .TxlaparoComment = VBStrToHPStr(Me.TxlaparoComment.PadRight(30), 30)
                        Else
                            .TxlaparoComment = VBStrToHPStr(Space(30), 30)
                        End If
                        .TxlaparoEeRate = VarToCOMP(Me.TxlaparoEeRate, 0, 4)
                        .TxlaparoErRate = VarToCOMP(Me.TxlaparoErRate, 0, 4)
                    End With
                    retStr = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return retStr
        End Function
        ''' <summary>
        ''' Returns a new TXLAPARO and leaves this one unchanged. retObj comes from the String
        ''' constructor, so its Tag and ExtraData are fresh, and IsDirty starts False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXLAPARO
            Try
                Dim retObj As New TXLAPARO(Nothing)
                Dim sTmpDFString As String = Trim(UCase(DataFormatString))
                If sTmpDFString = "QDBI" Then
                    ' The parsed record passes through the shared instance and stays there after
                    ' return. For a Nothing str the arrays stay Nothing, and New String of a
                    ' Nothing array is empty, so each converter below receives an empty string.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retObj
                        .TxlaparoEffDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxlaparoEffDate))
                        .TxlaparoAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.TxlaparoAuditDate))
                        .TxlaparoAuditId = HPStrToVBStr(New String(sQDBIInt.TxlaparoAuditId))
                        .TxlaparoComment = HPStrToVBStr(New String(sQDBIInt.TxlaparoComment))
                        ' CDbl turns what the reader returns into the Double field. The 4 passed
                        ' here is the same value that AsString passes to the matching writer.
                        .TxlaparoEeRate = CDbl(HPUnsignedNumToVar(New String(sQDBIInt.TxlaparoEeRate), 4))
                        .TxlaparoErRate = CDbl(HPUnsignedNumToVar(New String(sQDBIInt.TxlaparoErRate), 4))
                    End With
                Else
                    ' Follows the QDBI path, but reads the 46-character layout through sHPInt with
                    ' the COMP readers. The shared sHPInt keeps this record afterwards.
                    sHPInt = sHPInt.FromString(str)
                    With retObj
                        .TxlaparoEffDate = COMPToVBDate(New String(sHPInt.TxlaparoEffDate))
                        .TxlaparoAuditDate = COMPToVBDate(New String(sHPInt.TxlaparoAuditDate))
                        .TxlaparoAuditId = HPStrToVBStr(New String(sHPInt.TxlaparoAuditId))
                        .TxlaparoComment = HPStrToVBStr(New String(sHPInt.TxlaparoComment))
                        .TxlaparoEeRate = CDbl(COMPToVar(New String(sHPInt.TxlaparoEeRate), 4))
                        .TxlaparoErRate = CDbl(COMPToVar(New String(sHPInt.TxlaparoErRate), 4))
                    End With
                End If
                Return retObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXLAPARO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The result comes from this value's own fields, serialized through AsString in the given
        ''' format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Casting the new TXLAPARO to the interface boxes it. The caller holds that boxed copy, so
        ''' changes to it reach no other value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure
#End Region
End Class
