' Converts a PERPAY.STRS value into a fixed-width record string in one of two layouts, chosen by a
' format name. "QDBI" selects the QDBIStruct layout, and any other name selects the HPStruct
' layout. STRS.AsString copies each public field into a shared buffer structure: strings become
' space-padded fixed-width text, and numbers and dates go through a conversion helper for that
' layout. It then asks the buffer for its string form. GetSize reports the marshaled size of
' whichever buffer the same format name selects. Every error these methods catch is shown in a
' modal message box and then rethrown as an ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

Partial Public Class PERPAY
    Partial Public Structure RET_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Sequential layout keeps the fields in declared order. Each Char ByValArray marshals as
        ''' SizeConst one-byte ANSI characters, because Ansi is the default CharSet for structures,
        ''' so one record is 9+3+10+8+2+8+8+8 = 56 bytes.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend MidInit() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Serializes the record by marshaling it into unmanaged memory and copying those bytes
            ''' out, so the string has exactly one character per marshaled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The byte buffer is sized from the same SizeOf as the unmanaged block, so
                    ' Copy fills it exactly.
                    Dim myBytes(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim myIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(mySize)
                    Try
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, myIntPtr, True)
                        Runtime.InteropServices.Marshal.Copy(myIntPtr, myBytes, 0, mySize)
                    Finally
                        ' Freeing the block in Finally releases it even when StructureToPtr or
                        ' Copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(myIntPtr)
                    End Try
                    AsString = ByteArrayToString(myBytes)
                Catch ex As System.Exception
                    ' The message box is modal, so the wrapping exception is thrown only after the
                    ' user dismisses it. The original message and stack trace survive only as text
                    ' in the new exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged, so the result has to be assigned.
            ''' PtrToStructure reads a full record from the ANSI copy of str, so a shorter str is
            ''' first padded with spaces to one record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string, so a string longer than one record is
                    ' passed whole, and only its first mySize bytes are read.
                    Dim MyIntPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                    ' Bytes are taken in field order. For example, text starting "123456789ABC"
                    ' gives Ssn "123456789" and DiNo "ABC", and the next ten bytes become
                    ' LastName.
                    Dim r As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(MyIntPtr, Me.GetType), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(MyIntPtr)
                    FromString = r
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr. Codes 0 to 127 come out as ASCII, and
            ''' codes above 127 depend on the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The record size is used only for the Nothing case, which returns a
                    ' record-length string of spaces instead of an empty one.
                    Dim mySize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), mySize)
                        Exit Function
                    End If
                    Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two bytes per
            ''' character, so "AB" gives four bytes: 0x41 0x00 0x42 0x00. A Nothing argument fails
            ''' inside GetBytes and is rewrapped below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and " & _
                        "structure>RET_MASTER.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure STRS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' These buffers are Shared, so every STRS value writes into the same two instances. Each
        ''' AsString call overwrites the fields it sets before serializing.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
        ''' <summary>
        ''' Set only by the String constructor. A STRS created with Dim alone leaves Tag and
        ''' ExtraData as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Ssn0 is written only in the non-QDBI layout; the QDBI branch never reads it.
        ''' </summary>
        Public Ssn0 As Integer 'N(1) 0
        Public Ssn As Integer 'N(9) 0
        Public DiNo As String 'X(2)
        Public SeqNo As String 'X(4)
        Public MembCode As String 'X(2)
        Public RetAcctCode As String 'X(2)
        ''' <summary>
        ''' N(5)V2 means five integer digits and two decimals, which is why every money and rate
        ''' field is converted with the arguments 5 and 2.
        ''' </summary>
        Public RetBaseSalary As Double 'N(5)V2 COMP-3
        Public RetPayCode As String 'X(2)
        Public RetGross As Double 'N(5)V2 COMP-3
        Public RetRate As Double 'N(5)V2 COMP-3
        Public RetContCode As String 'X(2)
        Public RetContAmt As Double 'N(5)V2 COMP-3
        Public ServBegan As String 'X(4)
        Public ServEnded As String 'X(4)
        Public BoContRate As Double 'N(5)V2 COMP-3
        Public BoContAmt As Double 'N(5)V2 COMP-3
        Public AuditId As String 'X(4)
        ''' <summary>
        ''' AuditDate is a .NET Date, but each layout stores it as a number through a date-specific
        ''' helper.
        ''' </summary>
        Public AuditDate As Date 'N(8) COMP
        Public AuditTime As Integer 'N(8) COMP

        ''' <summary>
        ''' A VB structure can't declare a parameterless Sub New, so this constructor takes a string
        ''' it never reads. Its only job is to create Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Like AsString, this trims and upper-cases the format name first, so "qdbi" or " QDBI"
        ''' reports the QDBI record size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim mySize As Integer
            ' Anything other than QDBI, including an empty or Nothing format name, falls through
            ' to the HPStruct size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    mySize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and " & _
                        "structure>STRS.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and " & _
                        "structure>STRS.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    mySize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and " & _
                        "structure>STRS.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and " & _
                        "structure>STRS.  message>" & ex.Message.ToString & _
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return mySize

        End Function
        ''' <summary>
        ''' The format name picks the buffer and the conversion helpers. Each string field that is
        ''' Nothing is replaced with spaces of its width, and a shorter value is right-padded, so
        ''' SeqNo "AB" becomes "AB  " before conversion.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        With sQDBIInt
                            ' Ssn is converted as nine unsigned digits with no decimals, matching
                            ' its N(9) picture.
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            ' DiNo is three characters wide in this layout, but two in the HP
                            ' layout. It goes through InflateString with a "0" argument rather
                            ' than VBStrToHPStr.
                            .DiNo = If(Not DiNo Is Nothing, InflateString(DiNo.PadRight(3), 3, "0", False), InflateString(Space(3), 3, "0", False))
                            .SeqNo = If(Not SeqNo Is Nothing, VBStrToHPStr(SeqNo.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .MembCode = If(Not MembCode Is Nothing, VBStrToHPStr(MembCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetAcctCode = If(Not RetAcctCode Is Nothing, VBStrToHPStr(RetAcctCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            ' QDBI numeric fields use VarToQDBISignedNum, while the HP layout uses
                            ' VarToCOMP3 for the same fields.
                            .RetBaseSalary = VarToQDBISignedNum(RetBaseSalary, 5, 2)
                            .RetPayCode = If(Not RetPayCode Is Nothing, VBStrToHPStr(RetPayCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetGross = VarToQDBISignedNum(RetGross, 5, 2)
                            .RetRate = VarToQDBISignedNum(RetRate, 5, 2)
                            .RetContCode = If(Not RetContCode Is Nothing, VBStrToHPStr(RetContCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetContAmt = VarToQDBISignedNum(RetContAmt, 5, 2)
                            .ServBegan = If(Not ServBegan Is Nothing, VBStrToHPStr(ServBegan.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .ServEnded = If(Not ServEnded Is Nothing, VBStrToHPStr(ServEnded.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .BoContRate = VarToQDBISignedNum(BoContRate, 5, 2)
                            .BoContAmt = VarToQDBISignedNum(BoContAmt, 5, 2)
                            ' AuditId is eight characters wide here but four in the HP layout.
                            .AuditId = If(Not AuditId Is Nothing, VBStrToHPStr(AuditId.PadRight(8), 8), VBStrToHPStr(Space(8), 8))
                            ' Both audit values use unsigned-number helpers here, while the HP
                            ' branch uses the COMP helpers.
                            .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                            .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)

                            ' Serializing reads the shared buffer just filled above, so the string
                            ' reflects this call's field values.
                            AsString = sQDBIInt.AsString
                        End With
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and " & _
                            "structure>STRS.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and " & _
                            "structure>STRS.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Reached for every format name except a trimmed, upper-cased QDBI.
                Case Else
                    Try
                        With sHPInt
                            ' Ssn0 is a single digit stored ahead of the nine-digit Ssn, and
                            ' exists only in this layout.
                            .Ssn0 = VarToHPUnsignedNum(Ssn0, 1, 0)
                            .Ssn = VarToHPUnsignedNum(Ssn, 9, 0)
                            .DiNo = If(Not DiNo Is Nothing, VBStrToHPStr(DiNo.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .SeqNo = If(Not SeqNo Is Nothing, VBStrToHPStr(SeqNo.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .MembCode = If(Not MembCode Is Nothing, VBStrToHPStr(MembCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetAcctCode = If(Not RetAcctCode Is Nothing, VBStrToHPStr(RetAcctCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            ' These five N(5)V2 COMP-3 fields all go through VarToCOMP3 with five
                            ' integer and two decimal digits.
                            .RetBaseSalary = VarToCOMP3(RetBaseSalary, 5, 2)
                            .RetPayCode = If(Not RetPayCode Is Nothing, VBStrToHPStr(RetPayCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetGross = VarToCOMP3(RetGross, 5, 2)
                            .RetRate = VarToCOMP3(RetRate, 5, 2)
                            .RetContCode = If(Not RetContCode Is Nothing, VBStrToHPStr(RetContCode.PadRight(2), 2), VBStrToHPStr(Space(2), 2))
                            .RetContAmt = VarToCOMP3(RetContAmt, 5, 2)
                            .ServBegan = If(Not ServBegan Is Nothing, VBStrToHPStr(ServBegan.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .ServEnded = If(Not ServEnded Is Nothing, VBStrToHPStr(ServEnded.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            .BoContRate = VarToCOMP3(BoContRate, 5, 2)
                            .BoContAmt = VarToCOMP3(BoContAmt, 5, 2)
                            .AuditId = If(Not AuditId Is Nothing, VBStrToHPStr(AuditId.PadRight(4), 4), VBStrToHPStr(Space(4), 4))
                            ' AuditDate and AuditTime are both stored through COMP helpers, with
                            ' AuditTime as eight digits and no decimals.
                            .AuditDate = VBDateToCOMP(AuditDate)
                            .AuditTime = VarToCOMP(AuditTime, 8, 0)

                            ' HPStruct supplies its own AsString for this layout, and any
                            ' exception it raises is wrapped like the others below.
                            AsString = sHPInt.AsString
                        End With
                    Catch ex As System.Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and " & _
                            "structure>STRS.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and " & _
                            "structure>STRS.  message>" & ex.Message.ToString & _
                            "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
    End Structure
End Class
