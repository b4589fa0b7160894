' Converts GLDSYS record structures between their public .NET fields and fixed-width text images
' in two layouts: QDBI, and a default MPE layout. For CANNED_PAY_DIST, AsString passes each public
' field through a QSSHPNET converter into a shared private layout structure, then marshals that
' structure to one character per byte. FromString runs the reverse path: it fills a shared layout
' from the text and converts each slot back into a new CANNED_PAY_DIST. The layout structures do
' their own raw marshalling, and the interface methods only forward to the format-aware ones.
Option Strict Off
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
    Partial Public Structure BUDGET_CONTROL
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Marshals this layout into a freshly allocated unmanaged block of Size bytes, copies
            ''' the block into a managed array and turns each byte into one character. The text is
            ''' therefore as wide as the marshalled layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim Ret As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' The Finally below frees the block even if the copy throws, so no
                        ' unmanaged memory outlives the call.
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    Ret = ByteArrayToString(byteArray)
                Catch e As Exception
                    ' Every handler in this file shows a message box first and then rethrows an
                    ' ApplicationException whose text embeds the original message and stack trace.
                    ' The original exception is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return Ret
            End Function

            ''' <summary>
            ''' Builds and returns a new layout value from the text and leaves Me unchanged. Me
            ''' serves only to supply the size and the runtime type.
            ''' </summary>
            Friend Function FromString(str As String) As BUDGET_CONTROL.HPStruct
                Dim RetVar As BUDGET_CONTROL.HPStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating zero,
                    ' and PtrToStructure reads the structure's full width from that buffer, so str
                    ' is padded with blanks to at least as many characters as the layout is wide.
                    Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(str.PadRight(Size))
                    ' PtrToStructure reads Size bytes from the buffer, starting at the first
                    ' character. Characters beyond the layout width are ignored.
                    RetVar = CType(Marshal.PtrToStructure(pointer, Me.GetType), BUDGET_CONTROL.HPStruct)
                    Marshal.FreeHGlobal(pointer)
                    FromString = RetVar
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields blanks as wide as the marshalled layout. Otherwise each byte
            ''' becomes one character through Chr, so the text is as long as the array. Bytes above
            ''' 127 map through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim Ret As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Chr(32), Size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    Ret = sb.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return Ret
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Fields marshal in declaration order, so each field's offset in the text is the sum of
        ''' the widths before it. For example, AppDateYmd starts at 3+4+1+1+2+2 = 13, and the
        ''' declared widths add up to 69 characters.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcntrlStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReviseCounter() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BdgRollCntr() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AppDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BdgDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BdgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ActualsToDevDateYmd() As Char
            ''' <summary>
            ''' Same marshalling path as the HP layout's AsString above, applied to this layout.
            ''' </summary>
            Friend Function AsString() As String
                Dim Ret As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, pointer, True)
                        Marshal.Copy(pointer, byteArray, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(pointer)
                    End Try
                    Ret = ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return Ret
            End Function

            Friend Function FromString(str As String) As BUDGET_CONTROL.QDBIStruct
                Dim RetVar As BUDGET_CONTROL.QDBIStruct
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Only a non-null string is padded to the layout width; a Nothing string is
                    ' handed to StringToHGlobalAnsi as it is.
                    Dim pointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))
                    RetVar = CType(Marshal.PtrToStructure(pointer, Me.GetType), BUDGET_CONTROL.QDBIStruct)
                    Marshal.FreeHGlobal(pointer)
                    FromString = RetVar
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Dim Ret As String
                Try
                    ' The blank fallback width comes from the shared QDBI scratch layout, not from
                    ' the array.
                    Dim Size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Chr(32), Size)
                    End If
                    Dim sb As New System.Text.StringBuilder
                    Dim b As Byte
                    For Each b In byteArray
                        sb.Append(Chr(b))
                    Next
                    Ret = sb.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
                Return Ret
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return System.Text.UnicodeEncoding.Unicode.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure CANNED_PAY_DIST
        Implements IMasterfileRetriever
        ' ================================================================
        ' CANNED_PAY_DIST Structure Definition
        ' ================================================================

        ' instance variables
        Public Tag As Object
        ''' <summary>
        ''' Only the String constructor creates this dictionary and Tag. A CANNED_PAY_DIST made with
        ''' the implicit parameterless constructor leaves both as Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ' constructors
        Public Sub New(dummy As String)
            ' The condition is constant, so Tag is set on every call to this constructor.
            If True Then
                Tag = New Object
            End If
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ' shared methods
        Public Shared Function GetSize(DataFormatString As String) As Integer
            Dim size As Integer
            ' As in AsString and FromString, the format name is trimmed and uppercased before
            ' it is compared, so " qdbi" returns the QDBI size here.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    size = Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    size = Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            Return size
        End Function

        'Public function interface
        Public Function AsString(DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim RetVar As String
            Dim tmpS As String
            ' Only "QDBI" after trimming and uppercasing selects the QDBI layout. Every other
            ' value, including an unknown name, falls through to the MPE branch.
            tmpS = Trim(UCase(DataFormatString))
            If tmpS = "QDBI" Then
                Try
                    ' Every public field is written into the shared QDBI scratch structure before
                    ' it is marshalled. Whatever a previous call left there is overwritten slot by
                    ' slot.
                    With sQDBIInt
                        ' A Nothing string is replaced by blanks of the field width, so
                        ' marshalling always finds a filled character slot. A non-null string is
                        ' first padded on the right to that width.
                        If CpdWrNo IsNot Nothing Then .CpdWrNo = QSSHPNET.VBStrToHPStr(CpdWrNo.PadRight(8), 8) Else .CpdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If CpdFlag IsNot Nothing Then .CpdFlag = QSSHPNET.VBStrToHPStr(CpdFlag.PadRight(2), 2) Else .CpdFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .CpdClass = QSSHPNET.VarToHPUnsignedNum(CpdClass, 4, 0)
                        ' In QDBI the fiscal year is stored through the QDBI year converter with a
                        ' four-character pattern. The MPE branch below stores it as a plain
                        ' two-character string instead.
                        If CpdRfuFy IsNot Nothing Then .CpdRfuFy = QSSHPNET.VBStrToQDBIYear(CpdRfuFy.PadRight(4), "XXXX") Else .CpdRfuFy = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        .CpdAuditDate = QSSHPNET.VBDateToHPUnsignedNum(CpdAuditDate)
                        ' The audit id gets eight characters here but only four in the MPE branch.
                        If CpdAuditId IsNot Nothing Then .CpdAuditId = QSSHPNET.VBStrToHPStr(CpdAuditId.PadRight(8), 8) Else .CpdAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        .CpdAuditTime = QSSHPNET.VarToHPUnsignedNum(CpdAuditTime, 8, 0)
                    End With
                    ' The text comes from the shared structure, so its width is that of the QDBI
                    ' layout and not that of the data.
                    RetVar = sQDBIInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else 'default to MPE format
                Try
                    ' MPE branch: numbers and the date go through the COMP converters instead of
                    ' the unsigned-number ones, and the string fields use the HP layout's narrower
                    ' widths.
                    With sHPInt
                        If CpdWrNo IsNot Nothing Then .CpdWrNo = QSSHPNET.VBStrToHPStr(CpdWrNo.PadRight(8), 8) Else .CpdWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        If CpdFlag IsNot Nothing Then .CpdFlag = QSSHPNET.VBStrToHPStr(CpdFlag.PadRight(2), 2) Else .CpdFlag = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .CpdClass = QSSHPNET.VarToCOMP(CpdClass, 4, 0)
                        If CpdRfuFy IsNot Nothing Then .CpdRfuFy = QSSHPNET.VBStrToHPStr(CpdRfuFy.PadRight(2), 2) Else .CpdRfuFy = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        .CpdAuditDate = QSSHPNET.VBDateToCOMP(CpdAuditDate)
                        If CpdAuditId IsNot Nothing Then .CpdAuditId = QSSHPNET.VBStrToHPStr(CpdAuditId.PadRight(4), 4) Else .CpdAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        .CpdAuditTime = QSSHPNET.VarToCOMP(CpdAuditTime, 8, 0)
                    End With
                    RetVar = sHPInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
            Return RetVar
        End Function

        ''' <summary>
        ''' Returns a new CANNED_PAY_DIST and leaves this instance's public fields unchanged. Only
        ''' the shared scratch layout for the chosen format is overwritten on the way.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As CANNED_PAY_DIST
            Dim RetVar As CANNED_PAY_DIST
            Try
                ' Going through the String constructor gives the result a Tag and an empty
                ' ExtraData dictionary. IsDirty keeps its default of False.
                Dim ret As New CANNED_PAY_DIST(Nothing)
                Dim tmpS As String = LTrim(RTrim(UCase(DataFormatString)))
                If tmpS = "QDBI" Then
                    ' The text is first marshalled into the shared QDBI layout. Each character
                    ' slot is then wrapped in a String and converted back with the inverse of the
                    ' converter that AsString used for it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ret.CpdWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CpdWrNo))
                    ret.CpdFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CpdFlag))
                    ret.CpdClass = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CpdClass), 0)
                    ' Reverses the four-character QDBI year encoding using a two-character
                    ' pattern.
                    ret.CpdRfuFy = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.CpdRfuFy), "XX")
                    ret.CpdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.CpdAuditDate))
                    ret.CpdAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.CpdAuditId))
                    ret.CpdAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.CpdAuditTime), 0)
                Else
                    ' Format names that are not QDBI decode through the HP layout, mirroring the
                    ' default branch of AsString.
                    sHPInt = sHPInt.FromString(str)
                    ret.CpdWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.CpdWrNo))
                    ret.CpdFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.CpdFlag))
                    ret.CpdClass = QSSHPNET.COMPToVar(New String(sHPInt.CpdClass), 0)
                    ret.CpdRfuFy = QSSHPNET.HPStrToVBStr(New String(sHPInt.CpdRfuFy))
                    ret.CpdAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.CpdAuditDate))
                    ret.CpdAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CpdAuditId))
                    ret.CpdAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.CpdAuditTime), 0)
                End If
                Return ret
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>CANNED_PAY_DIST.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, and the text describes this instance.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface, not this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ' structure variables
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Field order fixes the text offsets. For example, CpdAuditDate starts at 8+2+2+2 =
            ''' 14, and the declared widths add up to 26 characters.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend CpdWrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CpdFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CpdClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend CpdRfuFy() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CpdAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CpdAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend CpdAuditTime() As Char
        End Structure

        ''' <summary>
        ''' Scratch layout shared by every CANNED_PAY_DIST. Each AsString or FromString call fills
        ''' it completely before reading it, so its contents only matter inside one call.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing

        ''' <summary>
        ''' Shared QDBI scratch layout, used the same way as sHPInt.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ' structure variables public
        Public CpdWrNo As String
        Public CpdFlag As String
        ''' <summary>
        ''' Held as an Integer here, but written to the text through numeric converters with a width
        ''' of 4 and no decimals.
        ''' </summary>
        Public CpdClass As Integer
        Public CpdRfuFy As String
        Public CpdAuditDate As Date
        Public CpdAuditId As String
        ''' <summary>
        ''' Written with a width of 8 and no decimals, in both formats.
        ''' </summary>
        Public CpdAuditTime As Integer
    End Structure
End Class
