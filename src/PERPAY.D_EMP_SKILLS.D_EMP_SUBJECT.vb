' Converts a PERPAY record between a structure of typed .NET fields and a fixed-width character
' string, in either a "QDBI" layout or, for any other format string, an HP layout. The public
' AsString copies each field through a conversion helper into a shared marshaling structure, and
' that structure's own AsString marshals it to unmanaged memory and reads the bytes back as one
' character per byte. FromString runs the other way: the string is marshaled into the shared
' structure, then each slot is converted back into a new record. Both marshaling structures are
' Shared, so every conversion on any instance overwrites them. ObjectToString and StringToObject
' expose the pair through IMasterfileRetriever.
Option Strict Off
Option Explicit On


Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Data
Imports System.Data.OleDb
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

	
#Region "Structures Grouped by record type and containing the IMasterfile Interface to support these Functions"
#Region "    Detail Record Formats"


#Region "        D_EMP_SKILLS Structure D_EMP_SKILLS   "

Public Partial Structure D_EMP_SKILLS
    Implements IMasterfileRetriever

    ''' <summary>
    ''' Each ByValArray of Char is one fixed-width slot. VB structures marshal Char as one ANSI byte
    ''' by default, so the slots lie end to end as 3+9+4+8+8+10+2+8+8+8 = 68 bytes, and
    ''' Marshal.SizeOf reports that record length.
    ''' </summary>
    Private Structure QDBIStruct
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> _
        Friend DiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
        Friend Ssn() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend Skill() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend DateAwarded() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend DateExpires() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> _
        Friend CertNumber() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend CertType() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend AuditTime() As Char

        ''' <summary>
        ''' The structure is marshaled into an unmanaged block of exactly its size and the bytes are
        ''' copied back to a managed array. ByteArrayToString then turns each byte into one
        ''' character, so the result is as long as Marshal.SizeOf(Me).
        ''' </summary>
        Friend Function AsString() As String
            Try

                Dim QDBISize As Integer = Marshal.SizeOf(Me)
                Dim QDBIStr() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}

                ' The block is freed in Finally, so it is released even when StructureToPtr or
                ' Copy throws.
                Dim strPtr As IntPtr = Marshal.AllocHGlobal(QDBISize)
                Try
                    Marshal.StructureToPtr(Me, strPtr, True)
                    Marshal.Copy(strPtr, QDBIStr, 0, QDBISize)
                Finally
                    Marshal.FreeHGlobal(strPtr)
                End Try

                Return ByteArrayToString(QDBIStr)

            Catch ex As Exception
                ' Every catch in this file follows this pattern: a modal message box with the text
                ' and stack trace comes first, so the call waits until it is dismissed, and then
                ' an ApplicationException carrying the same text is thrown. Callers therefore see
                ' ApplicationException, not the original exception type.
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Returns a new structure built from the string. Me supplies only the size and type, so
        ''' the caller must assign the result, as the public FromString does with the shared field.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            Try

                Dim QDBISize As Integer = Marshal.SizeOf(Me)

                ' Padding to the record size gives the ANSI buffer at least QDBISize bytes before
                ' PtrToStructure reads that many. A longer string is not cut; only its first
                ' QDBISize bytes are used. For example, 60 input characters for the 68-byte layout
                ' get 8 trailing spaces.
                Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QDBISize)))
                Dim retStruct As QDBIStruct = CType(Marshal.PtrToStructure(strPtr, Me.GetType), QDBIStruct)
                Marshal.FreeHGlobal(strPtr)

                Return retStruct

            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Chr turns each byte into exactly one character, so the byte count is kept. A Nothing
        ''' array yields a string of spaces sized to the sQDBIInt layout.
        ''' </summary>
        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
                Dim QDBISize As Integer = Marshal.SizeOf(sQDBIInt)
                If byteArray Is Nothing Then
                    Return New String(CChar(Space(1)), QDBISize)
                Else
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString
                End If
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' UnicodeEncoding writes two bytes per character (UTF-16), so the array is twice the
        ''' string length. This differs from the one-byte-per-character form that ByteArrayToString
        ''' reads.
        ''' </summary>
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
                Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding()

                Return encoding.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_SKILLS." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Structure
#End Region 'D_EMP_SKILLS structure

#End Region    'End of D recs

#Region "    Alphapac Record Formats"

#Region "        D_EMP_SUBJECT Structure   "

Public Partial Structure D_EMP_SUBJECT
    Implements IMasterfileRetriever

    ''' <summary>
    ''' Tag and ExtraData are attachments for callers. AsString and FromString never write them into
    ''' or read them from the record string.
    ''' </summary>
    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    ''' <summary>
    ''' Neither conversion sets this flag, so records returned by FromString carry False.
    ''' </summary>
    Public IsDirty As Boolean

    ''' <summary>
    ''' Text fields may be Nothing, and AsString writes those as blanks of the slot width. Numeric
    ''' and date fields always pass through the conversion helpers.
    ''' </summary>
    Public DiSsn As String
    Public Ssn0 As Integer
    Public Ssn As Integer
    Public DiSsn2 As String
    Public Ssn02 As Integer
    Public Ssn2 As Integer
    Public CrCode As String
    Public DiNo As String
    Public Subject As String
    Public CertLevel As String
    Public AuditId As String
    Public AuditDate As Date
    Public AuditTime As Integer
    Public SortSeq As String

#Region "Support Variables, Structures and Functions"

    ''' <summary>
    ''' These scratch structures are shared by every instance. Each AsString or FromString call
    ''' overwrites them, so their content reflects only the most recent conversion.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' VB structures cannot declare a parameterless Sub New, so this unused argument is what lets a
    ''' constructor allocate Tag and ExtraData. A record made with Dim or Nothing instead leaves
    ''' both as Nothing.
    ''' </summary>
    Public Sub New(ByVal dummy As String)
        Tag = New Object
        ExtraData = New Dictionary(Of String, Object)
    End Sub

    Private Partial Structure HPStruct
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend DiSsn() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend Ssn0() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
        Friend Ssn() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend DiSsn2() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
        Friend Ssn02() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> _
        Friend Ssn2() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
        Friend CrCode() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend DiNo() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend Subject() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> _
        Friend CertLevel() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend AuditId() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend AuditDate() As Char
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
        Friend AuditTime() As Char

        ''' <summary>
        ''' This uses the same marshal-and-copy steps as the QDBI structure's AsString, producing
        ''' one character per byte of the 52-byte layout.
        ''' </summary>
        Friend Function AsString() As String
            Try

                Dim HPSize As Integer = Marshal.SizeOf(Me)
                Dim HPStr() As Byte = New Byte(Marshal.SizeOf(Me) - 1) {}

                Dim strPtr As IntPtr = Marshal.AllocHGlobal(HPSize)
                Try
                    Marshal.StructureToPtr(Me, strPtr, True)
                    Marshal.Copy(strPtr, HPStr, 0, HPSize)
                Finally
                    Marshal.FreeHGlobal(strPtr)
                End Try

                Return ByteArrayToString(HPStr)

            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

    End Structure

    ''' <summary>
    ''' Returns Marshal.SizeOf of the shared structure for the chosen layout. Empty or Nothing also
    ''' fails the "QDBI" test and so returns the HP size.
    ''' </summary>
    Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
        Dim DataSize As Integer
        ' Like AsString and FromString, this trims and upper-cases before comparing, so "qdbi" or
        ' " QDBI" returns the QDBI size here as well.
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try

                DataSize = Marshal.SizeOf(sQDBIInt)

            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try

                DataSize = Marshal.SizeOf(sHPInt)

            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If
        Return DataSize
    End Function

    ''' <summary>
    ''' The format string is trimmed and upper-cased, so "qdbi" selects the QDBI layout. Any other
    ''' value, including empty, builds the HP layout. The result is the structure's marshaled
    ''' string, not the field values themselves.
    ''' </summary>
    Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
        Dim str As String
        Dim mDataFormatString = Trim(UCase(DataFormatString))
        If mDataFormatString = "QDBI" Then
            Try

                ' With on a Shared field writes straight into that field rather than into a copy,
                ' so the sQDBIInt.AsString call below sees every assignment made here.
                With sQDBIInt
                    If Me.DiSsn IsNot Nothing Then
                        ' In QDBI the value gets a 3-wide slot instead of the HP layout's 2.
                        ' PadRight guarantees at least 3 characters before InflateString sees the
                        ' value.
                        .DiSsn = CType(InflateString(Me.DiSsn.PadRight(3), 3, "0", False), Char())
                    Else
                        .DiSsn = CType(InflateString(Space(3), 3, "0", False), Char())
                    End If
                    'char number from passed in Variant value 
                    .Ssn = CType(VarToHPUnsignedNum(Me.Ssn, 9, 0), Char())

                    'Safely pads String And truncates it too. 
                    If Me.CrCode IsNot Nothing Then
                        ' For example, CrCode "AB" becomes "AB" followed by six spaces, 8
                        ' characters before conversion. A Nothing value takes the Else branch and
                        ' becomes 8 blanks.
                        .CrCode = CType(VBStrToHPStr(Me.CrCode.PadRight(8), 8), Char())
                    Else
                        .CrCode = CType(VBStrToHPStr(Space(8), 8), Char())
                    End If
                    If Me.Subject IsNot Nothing Then
                        .Subject = CType(VBStrToHPStr(Me.Subject.PadRight(4), 4), Char())
                    Else
                        .Subject = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If
                    If Me.CertLevel IsNot Nothing Then
                        .CertLevel = CType(VBStrToHPStr(Me.CertLevel.PadRight(2), 2), Char())
                    Else
                        .CertLevel = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.AuditId IsNot Nothing Then
                        .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(8), 8), Char())
                    Else
                        .AuditId = CType(VBStrToHPStr(Space(8), 8), Char())
                    End If

                    'char representation of HP date from VB date passed in 
                    .AuditDate = CType(VBDateToHPUnsignedNum(Me.AuditDate), Char())
                    ' AuditTime is formatted to an 8-digit unsigned number with the same helper
                    ' used for Ssn above.
                    .AuditTime = CType(VarToHPUnsignedNum(Me.AuditTime, 8, 0), Char())
                    If Me.SortSeq IsNot Nothing Then
                        .SortSeq = CType(VBStrToHPStr(Me.SortSeq.PadRight(6), 6), Char())
                    Else
                        .SortSeq = CType(VBStrToHPStr(Space(6), 6), Char())
                    End If
                End With

                ' Marshals the filled shared structure into the returned string.
                str = sQDBIInt.AsString
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try

                ' HP branch: every slot of HPStruct is filled, and the widths come from its
                ' SizeConst values.
                With sHPInt
                    'Safely pads String And truncates it too. 
                    If Me.DiSsn IsNot Nothing Then
                        .DiSsn = CType(VBStrToHPStr(Me.DiSsn.PadRight(2), 2), Char())
                    Else
                        .DiSsn = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    'char number from passed in Variant value 
                    .Ssn0 = CType(VarToHPUnsignedNum(Me.Ssn0, 1, 0), Char())
                    .Ssn = CType(VarToHPUnsignedNum(Me.Ssn, 9, 0), Char())
                    If Me.DiSsn2 IsNot Nothing Then
                        .DiSsn2 = CType(VBStrToHPStr(Me.DiSsn2.PadRight(2), 2), Char())
                    Else
                        .DiSsn2 = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    'char number from passed in Variant value 
                    .Ssn02 = CType(VarToHPUnsignedNum(Me.Ssn02, 1, 0), Char())
                    .Ssn2 = CType(VarToHPUnsignedNum(Me.Ssn2, 9, 0), Char())

                    If Me.CrCode IsNot Nothing Then
                        .CrCode = CType(VBStrToHPStr(Me.CrCode.PadRight(8), 8), Char())
                    Else
                        .CrCode = CType(VBStrToHPStr(Space(8), 8), Char())
                    End If
                    If Me.DiNo IsNot Nothing Then
                        .DiNo = CType(VBStrToHPStr(Me.DiNo.PadRight(2), 2), Char())
                    Else
                        .DiNo = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.Subject IsNot Nothing Then
                        .Subject = CType(VBStrToHPStr(Me.Subject.PadRight(4), 4), Char())
                    Else
                        .Subject = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If
                    If Me.CertLevel IsNot Nothing Then
                        .CertLevel = CType(VBStrToHPStr(Me.CertLevel.PadRight(2), 2), Char())
                    Else
                        .CertLevel = CType(VBStrToHPStr(Space(2), 2), Char())
                    End If
                    If Me.AuditId IsNot Nothing Then
                        ' The HP slot for AuditId is 4 characters wide, against 8 in the QDBI
                        ' branch.
                        .AuditId = CType(VBStrToHPStr(Me.AuditId.PadRight(4), 4), Char())
                    Else
                        .AuditId = CType(VBStrToHPStr(Space(4), 4), Char())
                    End If

                    'char representation of COMP date from VB date passed in 
                    .AuditDate = CType(VBDateToCOMP(Me.AuditDate), Char())
                    .AuditTime = CType(VarToCOMP(Me.AuditTime, 8, 0), Char())
                End With

                ' Marshals the shared HP structure into the returned string.
                str = sHPInt.AsString
            Catch ex As Exception
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_EMP_SUBJECT." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End If

        Return str
    End Function

    ''' <summary>
    ''' Builds and returns a new record, leaving Me unchanged. Fields the chosen layout does not
    ''' fill keep their defaults: Nothing, 0 or the zero Date. In the HP branch, for example,
    ''' SortSeq stays Nothing.
    ''' </summary>
    Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_SUBJECT
        Try
            ' Passing Nothing still runs the constructor, so the returned record has Tag and
            ' ExtraData allocated.
            Dim retrec As New D_EMP_SUBJECT(Nothing)
            Dim mDataFormatString = Trim(UCase(DataFormatString))
            If mDataFormatString = "QDBI" Then

                ' The parsed structure replaces the shared field, and the conversions below read
                ' from it.
                sQDBIInt = sQDBIInt.FromString(str)

                retrec.DiSsn = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True) 'Entire String going to cause trailing space Or 0 
                ' A 9-digit slot reaches at most 999,999,999, which fits in Integer (maximum
                ' 2,147,483,647).
                retrec.Ssn = CType(HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0), Integer)
                retrec.DiSsn2 = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True) 'Entire String going to cause trailing space Or 0 
                retrec.Ssn2 = CType(HPUnsignedNumToVar(New String(sQDBIInt.Ssn), 0), Integer)
                retrec.CrCode = HPStrToVBStr(New String(sQDBIInt.CrCode))
                retrec.DiNo = DeflateString(New String(sQDBIInt.DiSsn), 2, "0", True) 'Entire String going to cause trailing space Or 0 
                retrec.Subject = HPStrToVBStr(New String(sQDBIInt.Subject))
                retrec.CertLevel = HPStrToVBStr(New String(sQDBIInt.CertLevel))
                retrec.AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                retrec.AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                retrec.AuditTime = CType(HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0), Integer)

                retrec.SortSeq = HPStrToVBStr(New String(sQDBIInt.SortSeq))
            Else

                ' The HP string is parsed into the shared HP structure and replaces it before the
                ' field conversions below.
                sHPInt = sHPInt.FromString(str)

                retrec.DiSsn = HPStrToVBStr(New String(sHPInt.DiSsn))
                ' The 1-digit Ssn0 slot converts to an Integer from 0 to 9.
                retrec.Ssn0 = CType(HPUnsignedNumToVar(New String(sHPInt.Ssn0), 0), Integer)
                retrec.Ssn = CType(HPUnsignedNumToVar(New String(sHPInt.Ssn), 0), Integer)
                retrec.DiSsn2 = HPStrToVBStr(New String(sHPInt.DiSsn2))
                retrec.Ssn02 = CType(HPUnsignedNumToVar(New String(sHPInt.Ssn02), 0), Integer)
                retrec.Ssn2 = CType(HPUnsignedNumToVar(New String(sHPInt.Ssn2), 0), Integer)
                retrec.CrCode = HPStrToVBStr(New String(sHPInt.CrCode))
                retrec.DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                retrec.Subject = HPStrToVBStr(New String(sHPInt.Subject))
                retrec.CertLevel = HPStrToVBStr(New String(sHPInt.CertLevel))
                retrec.AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                ' Date and time are read back with the COMP helpers, the reverse of the HP branch
                ' in AsString.
                retrec.AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                retrec.AuditTime = CType(COMPToVar(New String(sHPInt.AuditTime), 0), Integer)

            End If
            Return retrec
        Catch ex As Exception
            ' Any failure in either branch, including one inside the nested FromString, ends here
            ' with the box and the rethrow.
            MsgBox("Error in Public FromString.  " & _
           "Class>PERPAY and structure>D_EMP_SUBJECT." _
            & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New System.ApplicationException("Error in Public FromString.  " & _
           "Class>PERPAY and structure>D_EMP_SUBJECT." _
            & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
        End Try
    End Function
#End Region    'General Purpose Structure support

#Region " Implementation of IMasterfileRetriever "

    ''' <summary>
    ''' Serializes this instance. The obj argument is not read, so the interface call always returns
    ''' Me.AsString.
    ''' </summary>
    Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
        Return Me.AsString(DataFormatString)
    End Function

    ''' <summary>
    ''' Returns a new record parsed from the string, boxed as the interface. Me is not modified,
    ''' though the shared marshaling structure is.
    ''' </summary>
    Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
        Return DirectCast(Me.FromString(str, DataFormatString), IMasterfileRetriever)
    End Function

#End Region 'TELTANORNet.Base.IMasterfileRetriever interface

End Structure ' D_EMP_SUBJECT structure

#End Region 'D_EMP_SUBJECT structure

#End Region    'End of DA,DB Recs

#End Region
End Class
