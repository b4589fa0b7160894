' Converts fixed-width text records into the D_IC_RULE_SEL table structure and reports record
' lengths for D_MSG_LIBRARY, using two byte layouts chosen by a format name: "QDBI", or the HP
' layout for any other name. Each layout is a private nested structure of fixed-size character
' arrays that Marshal copies to and from unmanaged memory one byte per character, so field order
' and SizeConst values define the record. The public FromString parses text into the shared layout
' instance for the chosen format, then converts each raw field through QSSHPNET helpers into the
' typed fields of a new table structure. StringToObject and ObjectToString expose parsing and
' formatting through IMasterfileRetriever, and GetSize gives the record length for each format.
Option Strict On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region "Table Structures"

    Partial Public Structure D_IC_RULE_SEL
        Implements IMasterfileRetriever

        ''' <summary>
        ''' HP record layout for D_IC_RULE_SEL, with twelve character arrays marshaled one byte each
        ''' in declaration order: 2+2+8+2+2+4+8+8+50+4+4+4 = 98 bytes. Changing any SizeConst or
        ''' reordering fields shifts every later field in the record.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslRuleId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslRuleSubtype As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslCompName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslCompVal1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslCompVal2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend IcslRfu As Char()
            ''' <summary>
            ''' The audit date, time and id take 4 bytes each here, against 8 in the QDBI layout,
            ''' and the public FromString decodes the date and time here with the COMP helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslAuditId As Char()

            ''' <summary>
            ''' Marshals this record into an unmanaged block of Marshal.SizeOf bytes, copies those
            ''' bytes into a managed array and turns each byte into one character, so the result has
            ''' the record length of 98.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    ' The unmanaged block is released in the Finally block, so it is freed even if
                    ' StructureToPtr or Copy throws.
                    Dim output As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, output, True)
                        Marshal.Copy(output, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(output)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch excep As Exception
                    ' A failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new record parsed from str; Me is used only for its size and type, so the
            ''' instance it is called on is not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts each character through the system ANSI code
                    ' page, so characters that code page cannot represent may not come back
                    ' unchanged. A Nothing str is passed on unpadded because PadRight cannot be
                    ' called on Nothing.
                    Dim input As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads Marshal.SizeOf bytes (98 here) from the ANSI copy of
                    ' str, so a shorter str was padded with spaces to the whole record.
                    ' Characters past 98 are not read.
                    Dim retval As HPStruct = CType(Marshal.PtrToStructure(input, Me.GetType), HPStruct)
                    ' The block is freed only after PtrToStructure has copied its bytes into the
                    ' arrays of retval.
                    Marshal.FreeHGlobal(input)
                    FromString = retval
                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds the text form one character per byte with Chr, so byte values map through
            ''' Chr's code page rules rather than UTF-16. A Nothing array yields a string of spaces
            ''' as long as the HP record (98), so the caller still gets a full-width blank record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' size is taken from the shared sHPInt instance and is used only for the
                    ' blank-record case.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim tempStringBuilder As New System.Text.StringBuilder
                    For Each tempByte As Byte In byteArray
                        tempStringBuilder.Append(Chr(tempByte))
                    Next
                    ByteArrayToString = tempStringBuilder.ToString
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character (for example "AB" gives
            ''' 4 bytes), which differs from the one-byte-per-character form the marshaled records
            ''' use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout of the same twelve fields in the same order, but with a 3-byte division
        ''' number, a 4-byte year and 8-byte audit fields: 3+4+8+2+2+4+8+8+50+8+8+8 = 113 bytes.
        ''' </summary>
        Private Structure QDBIStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend IcslDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslRuleId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend IcslRuleSubtype As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend IcslCompName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslCompVal1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslCompVal2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend IcslRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslAuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend IcslAuditId As Char()

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as the HP AsString and produces 113 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim output As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, output, True)
                        Marshal.Copy(output, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(output)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch excep As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads str to 113 characters before the ANSI copy, so PtrToStructure reads exactly the
            ''' first 113 bytes and ignores any text beyond them.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim input As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim retval As QDBIStruct = CType(Marshal.PtrToStructure(input, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(input)
                    FromString = retval
                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array here yields 113 spaces, the marshaled length of the shared sQDBIInt
            ''' instance.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim tempStringBuilder As New System.Text.StringBuilder
                    For Each tempByte As Byte In byteArray
                        tempStringBuilder.Append(Chr(tempByte))
                    Next
                    ByteArrayToString = tempStringBuilder.ToString
                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Uses the same UTF-16 encoding as the HP version, two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(
              ByVal str As String
              ) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End Function

        End Structure


        ''' <summary>
        ''' Parses one record in the layout named by DataFormatString and returns a new
        ''' D_IC_RULE_SEL. The name is trimmed and upper-cased, so "QDBI" in any case picks the QDBI
        ''' layout, and every other value, empty included, falls to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_IC_RULE_SEL
            Try
                ' retVal is built with the one-argument constructor, and each of the twelve record
                ' fields is then assigned in whichever branch runs.
                Dim retVal As New D_IC_RULE_SEL(Nothing)
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed record is stored in the shared sQDBIInt field, so it is
                        ' shared by all D_IC_RULE_SEL values and stays there until the next QDBI
                        ' parse replaces it.
                        GLDSYS.D_IC_RULE_SEL.sQDBIInt = GLDSYS.D_IC_RULE_SEL.sQDBIInt.FromString(str)
                        ' The 3-character QDBI division number goes through DeflateString with 2
                        ' and "0", while the HP branch reads its 2-character field as plain text.
                        ' The 4-character year likewise goes through QDBIYearToVBStr with "XX".
                        retVal.IcslDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.IcslDiNo), 2, "0", True)
                        retVal.IcslYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.IcslYrNo), "XX")
                        retVal.IcslRuleId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslRuleId))
                        retVal.IcslSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslSeqNo))
                        retVal.IcslRuleSubtype = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslRuleSubtype))
                        retVal.IcslCompName = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslCompName))
                        retVal.IcslCompVal1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslCompVal1))
                        retVal.IcslCompVal2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslCompVal2))
                        retVal.IcslRfu = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslRfu))
                        ' In this layout the audit date and time come from 8-byte unsigned numeric
                        ' text. The time result is converted to Integer with CType, so a value
                        ' outside Integer's range throws and reaches the Catch below.
                        retVal.IcslAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.IcslAuditDate))
                        retVal.IcslAuditTime = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.IcslAuditTime), 0), Integer)
                        retVal.IcslAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IcslAuditId))
                    Case Else
                        ' HP path: the same steps using the shared sHPInt buffer and the 98-byte
                        ' layout, with the 4-byte audit date and time decoded by the COMP helpers.
                        GLDSYS.D_IC_RULE_SEL.sHPInt = GLDSYS.D_IC_RULE_SEL.sHPInt.FromString(str)
                        retVal.IcslDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslDiNo))
                        retVal.IcslYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslYrNo))
                        retVal.IcslRuleId = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslRuleId))
                        retVal.IcslSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslSeqNo))
                        retVal.IcslRuleSubtype = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslRuleSubtype))
                        retVal.IcslCompName = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslCompName))
                        retVal.IcslCompVal1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslCompVal1))
                        retVal.IcslCompVal2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslCompVal2))
                        retVal.IcslRfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslRfu))
                        retVal.IcslAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.IcslAuditDate))
                        retVal.IcslAuditTime = CType(QSSHPNET.COMPToVar(New String(sHPInt.IcslAuditTime), 0), Integer)
                        retVal.IcslAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.IcslAuditId))
                End Select
                Return retVal
            Catch excep As Exception
                ' The Catch wraps both branches, so a failure in the layout parse or in any field
                ' conversion is reported here and replaced by an ApplicationException.
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
            Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_IC_RULE_SEL.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Formats this instance through AsString with the given format. The obj argument is not
        ''' read, so the caller must call this on the value it wants written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever,
            ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through the public FromString and returns the result boxed as
        ''' IMasterfileRetriever. The fields of the instance it is called on are not changed, but
        ''' the shared layout buffer is overwritten.
        ''' </summary>
        Public Function StringToObject(ByVal str As String,
           ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure ' VB Table D_IC_RULE_SEL 
#End Region


#Region "Table Structures"
    Partial Public Structure D_MSG_LIBRARY
        Implements IMasterfileRetriever
        ''' <summary>
        ''' The constructor sets Tag and ExtraData to new objects; in a default-valued structure
        ''' both are Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean 'Tracks if row is changed
        Public MsgDist As String
        Public MsgType As String
        Public MsgId As String
        Public MsgRefDist As String
        Public MsgTypeCode As String
        Public MsgDiNo As String
        ''' <summary>
        ''' ReDim MsgTxt(9) in the constructor gives ten elements, indexes 0 to 9.
        ''' </summary>
        <ArraySize(9)> Public MsgTxt() As String
        Public MsgAuditDate As Date
        Public MsgAuditId As String
        Public MsgAuditTime As Integer
        ''' <summary>
        ''' Shared layout instances whose marshaled sizes GetSize returns; every D_MSG_LIBRARY value
        ''' uses the same two instances.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' A VB structure cannot declare a parameterless constructor, so this one takes an unused
        ''' argument in order to allocate Tag, ExtraData and the message text array.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim MsgTxt(9)
        End Sub
        ''' <summary>
        ''' Returns the record length in bytes for the named format by calling Marshal.SizeOf on the
        ''' matching shared layout instance. Any value other than QDBI, empty included, gives the HP
        ''' size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retval As Integer
            ' The name is trimmed and upper-cased first, as FromString does, so "qdbi" or padded
            ' text also returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    retval = Marshal.SizeOf(GLDSYS.D_MSG_LIBRARY.sQDBIInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            Else
                Try
                    retval = Marshal.SizeOf(GLDSYS.D_MSG_LIBRARY.sHPInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_MSG_LIBRARY.  message>" + excep.Message.ToString + "<stacktrace>" + excep.StackTrace.ToString)
                End Try
            End If
            ' This line is reached only when SizeOf succeeded, because both Catch blocks rethrow.
            Return retval
        End Function
    End Structure 'VB Table D_MSG_LIBRARY
#End Region

End Class
