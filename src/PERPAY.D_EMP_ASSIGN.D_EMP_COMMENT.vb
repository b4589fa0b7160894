' Converts fixed-width text records to and from the D_EMP_ASSIGN structure in two layouts, and
' gives D_EMP_COMMENT its fields, a constructor and a record-size lookup. FromString picks a
' layout from a format name. "QDBI" parses with QDBIStruct, and every other name parses with
' HPStruct. Each nested structure maps the string onto fixed-width character fields through
' unmanaged memory, and a QSSHPNET helper then converts each field into a D_EMP_ASSIGN member. The
' parsed record is stored in the shared sQDBIInt or sHPInt before it is copied, so those fields
' keep the last record read. Most methods show any error in a message box and then rethrow it as
' an ApplicationException that carries the original message and stack trace.
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

Partial Public Class PERPAY

    Partial Public Structure D_EMP_ASSIGN
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds a new value from str and leaves the current instance unchanged. The format name
        ''' is trimmed and upper-cased, so "qdbi " selects QDBI. Any other name, including an empty
        ''' one, falls through to the HP layout.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_ASSIGN
            Try
                ' A field that a branch below does not assign keeps whatever New(Nothing) gave it.
                Dim tmp As New D_EMP_ASSIGN(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed QDBI record is written into the shared sQDBIInt and then read
                        ' from there, so this field changes on every QDBI call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBIStruct has a single three-character PatEaDiSsn and no Ssn0, AssgnDi
                        ' or Di fields. So PatEaDiSsn, PatEaAssgnDi and PatEaDi are all decoded
                        ' from that one source, and PatEaSsn0 is not set in this branch.
                        tmp.PatEaDiSsn = QSSHPNET.DeflateString(New String(sQDBIInt.PatEaDiSsn), 2, "0", True)
                        ' If CInt cannot turn the helper's result into an Int32, it throws, and
                        ' the Catch below reports the failure.
                        tmp.PatEaSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PatEaSsn)))
                        tmp.PatEaAssgnDi = QSSHPNET.DeflateString(New String(sQDBIInt.PatEaDiSsn), 2, "0", True)
                        tmp.PatEaAssgnCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaAssgnCode))
                        tmp.PatEaDi = QSSHPNET.DeflateString(New String(sQDBIInt.PatEaDiSsn), 2, "0", True)
                        tmp.PatEaSch = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaSch))
                        tmp.PatEaMinutes = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaMinutes))
                        ' The six one-character day fields fill PatEaDOW indexes 0 to 5 in order,
                        ' so tmp's array must already exist with at least six slots.
                        tmp.PatEaDOW(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_1))
                        tmp.PatEaDOW(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_2))
                        tmp.PatEaDOW(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_3))
                        tmp.PatEaDOW(3) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_4))
                        tmp.PatEaDOW(4) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_5))
                        tmp.PatEaDOW(5) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaDOW_6))
                        ' QDBI date fields are eight characters wide and are decoded with
                        ' HPUnsignedNumToVBDate. The HP branch instead reads four-character fields
                        ' with COMPToVBDate.
                        tmp.PatEaStartDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PatEaStartDate))
                        tmp.PatEaEndDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PatEaEndDate))
                        tmp.PatEaAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PatEaAuditId))
                        tmp.PatEaAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.PatEaAuditDate))
                        tmp.PatEaAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.PatEaAuditTime)))
                    Case Else
                        ' Any format name other than QDBI uses the 58-character HP layout, which
                        ' has a separate field for every member. The parsed record is kept in the
                        ' shared sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        tmp.PatEaDiSsn = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDiSsn))
                        tmp.PatEaSsn0 = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PatEaSsn0)))
                        tmp.PatEaSsn = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sHPInt.PatEaSsn)))
                        tmp.PatEaAssgnDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaAssgnDi))
                        tmp.PatEaAssgnCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaAssgnCode))
                        tmp.PatEaDi = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDi))
                        tmp.PatEaSch = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaSch))
                        tmp.PatEaMinutes = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaMinutes))
                        tmp.PatEaDOW(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_1))
                        tmp.PatEaDOW(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_2))
                        tmp.PatEaDOW(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_3))
                        tmp.PatEaDOW(3) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_4))
                        tmp.PatEaDOW(4) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_5))
                        tmp.PatEaDOW(5) = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaDOW_6))
                        ' The HP dates and audit time are four characters each and are decoded
                        ' with the COMP helpers rather than the unsigned-number helpers used for
                        ' QDBI.
                        tmp.PatEaStartDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PatEaStartDate))
                        tmp.PatEaEndDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PatEaEndDate))
                        tmp.PatEaAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.PatEaAuditId))
                        tmp.PatEaAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.PatEaAuditDate))
                        tmp.PatEaAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.PatEaAuditTime)))
                End Select
                ' tmp is a structure, so the caller receives a copy.
                Return tmp
            Catch ex As Exception
                ' The message box appears before the throw, so the throw waits until the user
                ' closes it. The new exception carries the text but does not keep the original
                ' exception as InnerException.
                MsgBox("Error in Public FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' obj is never read. The current instance is serialized through AsString with the given
        ''' format name.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Delegates to FromString. The returned structure is boxed as the interface type, so later
        ''' changes to the boxed object do not reach the original value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Maps an HP record as one-byte characters in declaration order: 2+1+9+2+8+2+4+4, then six
        ''' one-byte day flags, then five four-byte fields, for 58 bytes in all. Field order and
        ''' SizeConst define the layout, so reordering or resizing any field shifts every field
        ''' after it.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatEaDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PatEaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatEaAssgnDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaAssgnCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PatEaDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaSch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaMinutes() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_6() As Char
            ''' <summary>
            ''' The start, end, audit-id, audit-date and audit-time fields are four bytes each here,
            ''' half their QDBI width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaAuditTime() As Char

            ''' <summary>
            ''' Serializes the current fields back into a record string. The structure is marshalled
            ''' into an unmanaged buffer of Marshal.SizeOf bytes and copied into a managed array,
            ''' and each byte then becomes one character. The result is therefore exactly as long as
            ''' the record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    ' The allocation is paired with the FreeHGlobal in the Finally block below, so
                    ' the buffer is released even when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Because the conversion is byte for byte, a 58-byte buffer becomes a
                    ' 58-character string.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a new HPStruct and leaves this one unchanged. Me supplies only the
            ''' size and the type.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' str is padded with spaces to the record size and copied out as ANSI. A
                    ' 40-character str gets 18 trailing spaces, so the fields at the end read as
                    ' blanks. A longer str is copied whole, but only the first size bytes are read
                    ' into fields.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the bytes in field order into new Char arrays of each
                    ' SizeConst length.
                    Dim tmp As HPStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), HPStruct)
                    ' The buffer can be freed here because PtrToStructure has already copied every
                    ' field into managed arrays.
                    Marshal.FreeHGlobal(ptr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Chr turns each byte into one character, and values above 127 go through the current
            ''' ANSI code page. A Nothing array yields a string of spaces as long as the HP record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' len is used only in the Nothing branch.
                    Dim len As Int32 = Marshal.SizeOf(sHPInt)
                    If byteArray IsNot Nothing Then

                        Dim tmpstr As String = ""
                        For Each b As Byte In byteArray
                            tmpstr &= Chr(b).ToString
                        Next
                        Return tmpstr
                    Else
                        Return New [String](CChar(Space(1)), len)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, so it gives two bytes per character, twice
            ''' the width of these one-byte records. For example, "AB" becomes 4 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Maps a QDBI record as one-byte characters in declaration order. PatEaDiSsn is three
        ''' bytes and there are no separate Ssn0, AssgnDi or Di fields. The last five fields are
        ''' eight bytes each, which gives 3+9+8+4+4+6+40 = 74.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PatEaDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PatEaSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaAssgnCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaSch() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PatEaMinutes() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PatEaDOW_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaStartDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaEndDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PatEaAuditTime() As Char

            ''' <summary>
            ''' Follows the same steps as HPStruct.AsString over the 74-byte QDBI layout, so the
            ''' result is 74 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}

                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses str into a new QDBIStruct and leaves this one unchanged. Only the first size
            ''' bytes of a longer str are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' A shorter str is first padded with spaces to 74 characters, the full QDBI
                    ' record length.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' Fields are filled in declaration order, so characters 1 to 3 go to
                    ' PatEaDiSsn and 4 to 12 go to PatEaSsn.
                    Dim tmp As QDBIStruct = DirectCast(Marshal.PtrToStructure(ptr, Me.[GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts byte for byte through Chr. A Nothing array yields a blank string as long as
            ''' the QDBI record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' len matters only in the Nothing branch.
                    Dim len As Int32 = Marshal.SizeOf(sQDBIInt)
                    If byteArray IsNot Nothing Then

                        Dim tmpstr As String = ""
                        For Each b As Byte In byteArray
                            tmpstr &= Chr(b).ToString
                        Next
                        Return tmpstr
                    Else
                        Return New [String](CChar(Space(1)), len)
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Produces two UTF-16 bytes per character, so its output is not a QDBI record image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" + "PERPAY" + " and structure>" + "D_EMP_ASSIGN" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure D_EMP_COMMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData are created only by the New(dummy) constructor. A default-initialized
        ''' D_EMP_COMMENT has both set to Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiSsn As String
        ''' <summary>
        ''' Ssn0 and Ssn are kept as two separate integers, mirroring how D_EMP_ASSIGN splits them
        ''' in the HP layout. DiSsn2, Ssn02 and Ssn2 form a second set of the same shape.
        ''' </summary>
        Public Ssn0 As Int32
        Public Ssn As Int32
        Public DiSsn2 As String
        Public Ssn02 As Int32
        Public Ssn2 As Int32
        Public CommentType As String
        Public Comment As String
        Public ComDate As Date
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Int32
        Public SeqNo As String
        ''' <summary>
        ''' These shared layout instances are read by GetSize, and Marshal.SizeOf depends on the
        ''' type's layout, not on the field values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' dummy is never read. Every field except Tag and ExtraData keeps its default: Nothing for
        ''' strings, 0 for numbers and False for IsDirty.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the record length in characters for the named format. Any name that is not QDBI,
        ''' including an empty one, gets the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            ' As in FromString in D_EMP_ASSIGN, the name is trimmed and upper-cased first. "qdbi" or
            ' " QDBI" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf measures the QDBI type's layout, so the result is the same however
                    ' sQDBIInt is filled.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The error text says GetSizeQDBI here and GetSizeMPE in the other branch,
                    ' which shows which layout failed.
                    MsgBox("Error in GetSizeQDBI.  Class>" + "PERPAY" + " and structure>" + "D_EMP_COMMENT" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" + "PERPAY" + " and structure>" + "D_EMP_COMMENT" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The HP size is returned for every format name that did not match QDBI above.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" + "PERPAY" + " and structure>" + "D_EMP_COMMENT" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" + "PERPAY" + " and structure>" + "D_EMP_COMMENT" + ".  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
