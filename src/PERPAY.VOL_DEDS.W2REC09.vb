' Converts between fixed-width text records and the VOL_DEDS structure, and gives W2REC09 record
' sizes, with two byte layouts chosen by a format name. "QDBI" selects one layout and any other
' value selects the HP layout. Reading runs from VOL_DEDS.FromString into a private layout
' structure's FromString, which maps padded text onto fixed-size character fields through
' unmanaged memory; each field is then converted into a VOL_DEDS member. The two layouts match
' except for the three audit fields, which are 8 characters each in QDBI and 4 in HP, giving 278-
' and 266-character records. Each Try block shows a message box and then rethrows as an
' ApplicationException.
Option Strict Off
Option Explicit On
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure VOL_DEDS
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Builds a new VOL_DEDS from one record of text. DataFormatString picks the layout, str is
        ''' parsed into that layout, and each fixed-width field becomes one member, so a value's
        ''' meaning depends only on its position in str. A shorter str is space-padded by the
        ''' layout's FromString, and text past the record length is never read.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As VOL_DEDS
            Try
                ' Filling a new instance instead of Me leaves the structure this is called on
                ' unchanged; only the returned value carries the parsed record.
                Dim tmp As New VOL_DEDS(Nothing)
                
                ' Trim and UCase let "qdbi " or " QDBI" select QDBI. Every other value, including
                ' an empty string, falls through to the HP layout in Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed layout is stored in the shared sQDBIInt before the fields
                        ' below are read from it, so that shared value holds this record until the
                        ' next QDBI parse replaces it.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Each Char() field is first made into a String with New String and then
                        ' passed to HPStrToVBStr. For example, in this layout No is characters 0
                        ' to 3 of str and Name is characters 4 to 33.
                        tmp.No = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                        tmp.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        tmp.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                        tmp.PayName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayName))
                        tmp.PayAddr1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayAddr1))
                        tmp.PayAddr2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayAddr2))
                        tmp.PayAddr3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayAddr3))
                        tmp.PayCity = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayCity))
                        tmp.PayState = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayState))
                        tmp.PayZip = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PayZip))
                        tmp.Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Kind))
                        tmp.PaymentVdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaymentVdNo))
                        tmp.Ident = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ident))
                        tmp.PaymentCycle = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PaymentCycle))
                        tmp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' In QDBI the audit date and time are 8-character fields at offsets 208 to
                        ' 215 and 216 to 223. They go through the HPUnsigned converters, while the
                        ' HP branch reads 4-character fields with the COMP converters.
                        tmp.AuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        tmp.AuditTime = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        tmp.Group = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Group))
                        tmp.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rfu))
                    Case Else
                        ' Any format text other than QDBI lands here and fills the same members
                        ' from the 266-character HP layout, through the shared sHPInt.
                        sHPInt = sHPInt.FromString(str)
                        tmp.No = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        tmp.Name = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        tmp.NameAbbr = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                        tmp.PayName = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayName))
                        tmp.PayAddr1 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayAddr1))
                        tmp.PayAddr2 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayAddr2))
                        tmp.PayAddr3 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayAddr3))
                        tmp.PayCity = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayCity))
                        tmp.PayState = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayState))
                        tmp.PayZip = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PayZip))
                        tmp.Kind = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Kind))
                        tmp.PaymentVdNo = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PaymentVdNo))
                        tmp.Ident = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Ident))
                        tmp.PaymentCycle = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.PaymentCycle))
                        tmp.AuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' In the HP layout AuditDate is at offsets 204 to 207 and AuditTime at 208
                        ' to 211, 4 characters each, which is why the COMP converters are used
                        ' here.
                        tmp.AuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        tmp.AuditTime = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        ' Group and Rfu follow the audit fields, so their offsets differ by 12
                        ' between layouts: Group starts at 212 here and at 224 in QDBI.
                        tmp.Group = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Group))
                        tmp.Rfu = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End Select
                Return tmp
            Catch ex As Exception
                ' The message box blocks until it is dismissed, and only then is the
                ' ApplicationException raised. That exception carries the original message and
                ' stack trace as text, not as InnerException, so callers catching by type see only
                ' ApplicationException.
                MsgBox("Error in Public FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Writes this instance out as text through AsString, using the same format text to choose
        ''' the layout.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' VOL_DEDS is a Structure, so the interface value returned holds a boxed copy of the
        ''' parsed record, separate from this instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        ''' <summary>
        ''' Fixed-width HP record layout: the SizeConst values give each field's character count in
        ''' order, 266 in all. Every field is a ByValArray of Char, so marshaling stores the fields
        ''' back to back, one ANSI byte per character, with no gaps between them.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Changing any SizeConst or the field order moves the offset of every later field and
            ''' changes the record length that FromString pads to and AsString produces.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend PayCity As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayState As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PayZip As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PaymentVdNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ident As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaymentCycle As Char()
            ''' <summary>
            ''' AuditId starts at offset 200 in both layouts; from here on, the widths differ from
            ''' QDBIStruct.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend [Group] As Char()
            ''' <summary>
            ''' Rfu is the last 50 characters, offsets 216 to 265 of the 266-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Rfu As Char()
            ''' <summary>
            ''' Marshals Me into a block of SizeOf(Me) bytes, copies the block into a managed array
            ''' and turns each byte into one character. The returned text is therefore exactly the
            ''' layout length, 266 characters here.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Bytes As Byte() = New Byte(MARSHAL.SizeOf(Me) - 1) {}
                    ' The block is freed in Finally, so it is released even when StructureToPtr or
                    ' Copy throws.
                    Dim Ptr As IntPtr = MARSHAL.AllocHGlobal(size)
                    Try
                        MARSHAL.StructureToPtr(Me, Ptr, True)
                        MARSHAL.Copy(Ptr, Bytes, 0, size)
                    Finally
                        MARSHAL.FreeHGlobal(Ptr)
                    End Try
                    ' ByteArrayToString maps one byte to one character, which keeps the positions
                    ' that FromString relies on when the text is read back.
                    AsString = ByteArrayToString(Bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Copies str into unmanaged memory as ANSI bytes, one per character, and reads the
            ''' layout straight from those bytes. Fields are taken by position from the start of
            ''' str, and a shorter str is first padded with spaces to one whole HP record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = MARSHAL.SizeOf(Me)
                    ' Nothing is passed on as it is. Otherwise PadRight fills a short string with
                    ' spaces up to size, so a 10-character str becomes 266 characters and the
                    ' later fields read as blanks. PadRight never shortens, so a longer str is
                    ' copied in full.
                    Dim Ptr As IntPtr = MARSHAL.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads SizeOf bytes from the start of the block and fills each
                    ' Char() field with its fixed count of characters.
                    Dim tmp As HPStruct = CType(Marshal.PtrToStructure(Ptr, Me.GetType), HPStruct)
                    ' The block can be freed at once, because the returned structure holds its own
                    ' managed arrays, filled during PtrToStructure.
                    MARSHAL.FreeHGlobal(Ptr)
                    FromString = tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr turns each byte into one character through the current ANSI code page, so n
            ''' bytes give a string of exactly n characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing array gives a blank record of SizeOf(sHPInt) spaces rather than an
                    ' empty string. With Option Strict Off, the one-character string from Space(1)
                    ' is converted to the Char that New String expects.
                    If byteArray Is Nothing Then ByteArrayToString = New String(Space(1), size) : Exit Function
                    Dim STB As New Text.StringBuilder
                    For Each B As Byte In byteArray
                        STB.Append(Chr(B))
                    Next
                    ByteArrayToString = STB.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes str as UTF-16 with two bytes per character, so 266 characters give 532
            ''' bytes. This differs from the one-byte-per-character form that the marshaling uses.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ''' <summary>
        ''' Uses the same field order and widths as HPStruct, except that AuditId, AuditDate and
        ''' AuditTime are 8 characters instead of 4. That makes the record 278 characters and moves
        ''' every field after AuditId to a new offset.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend NameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend PayAddr3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)>
            Friend PayCity As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend PayState As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)>
            Friend PayZip As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Kind As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend PaymentVdNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend Ident As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend PaymentCycle As Char()
            ''' <summary>
            ''' AuditId ends at offset 207 here, which pushes AuditDate to 208 and the later fields
            ''' 4, 8 and then 12 places past their HP offsets.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AuditTime As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend [Group] As Char()
            ''' <summary>
            ''' Rfu is the last 50 characters, offsets 228 to 277 of the 278-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend Rfu As Char()
            ''' <summary>
            ''' Works like the HP AsString, but produces 278 characters for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Bytes As Byte() = New Byte(MARSHAL.SizeOf(Me) - 1) {}
                    Dim Ptr As IntPtr = MARSHAL.AllocHGlobal(size)
                    Try
                        MARSHAL.StructureToPtr(Me, Ptr, True)
                        MARSHAL.Copy(Ptr, Bytes, 0, size)
                    Finally
                        MARSHAL.FreeHGlobal(Ptr)
                    End Try
                    AsString = ByteArrayToString(Bytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Same as the HP version, but a shorter str is padded to one whole 278-character
            ''' QDBI record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = MARSHAL.SizeOf(Me)
                    ' A 266-character HP record parsed here gets 12 spaces of padding, and every
                    ' field from AuditDate on is read from shifted positions. The format text must
                    ' therefore match the record's actual layout.
                    Dim Ptr As IntPtr = MARSHAL.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tmp As QDBIStruct = CType(Marshal.PtrToStructure(Ptr, Me.GetType), QDBIStruct)
                    MARSHAL.FreeHGlobal(Ptr)
                    FromString = tmp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' For this layout a Nothing array gives SizeOf(sQDBIInt) spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then ByteArrayToString = New String(Space(1), size) : Exit Function
                    Dim STB As New Text.StringBuilder
                    For Each B As Byte In byteArray
                        STB.Append(Chr(B))
                    Next
                    ByteArrayToString = STB.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Uses the same two-bytes-per-character UTF-16 encoding as the HP version.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class" & ">" & "PERPAY" & " and structure" & ">" & "VOL_DEDS" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure W2REC09
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this constructor
        ''' takes an argument. It creates Tag, ExtraData and RfuAmt so callers can use them at once.
        ''' Every other field keeps its default: Nothing, 0, False or the zero Date.
        ''' </summary>
        Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' New Double(9) {} has upper bound 9, so RfuAmt holds 10 values, indexes 0 to 9, which
            ' matches the ArraySize(9) mark on the field.
            RfuAmt = New Double(9) {}
        End Sub
        ''' <summary>
        ''' Tag and ExtraData are reference fields, so copying a W2REC09 value copies only the
        ''' references, and both copies share one object and one dictionary.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public Filler As Integer
        Public Ssn As Integer
        Public EmpType As String
        Public ExtrefNo As Integer
        Public TaxYear As String
        ''' <summary>
        ''' In a Visual Basic Structure, Dim declares a Public field, so DateChanged is as visible
        ''' as the fields around it.
        ''' </summary>
        Dim DateChanged As Date
        Public LastName As String
        Public FirstName As String
        Public Mi As String
        Public Suffix As String
        Public Street As String
        Public City As String
        Public State As String
        Public ZipCode As String
        Public ZipDash As String
        Public ZipExt As String
        Public PcNo As String
        Public RetSystem As String
        Public PayLoc As String
        Public PayLoc2 As String
        Public BirthYear As String
        Public ExemSit As String
        Public EmpInfoRfu As String
        Public ControlDi As String
        Public ControlSeq As String
        Public StateCode As String
        Public HandEnteredFlag As String
        Public RetFlag As String
        Public SsnFlag As String
        Public W23pSlFlag As String
        Public RetplanFlag As String
        Public StatEmployee As String
        Public RecordSource As String
        Public StateGrossIsValid As String
        Public SuffixIsValid As String
        Public FlagRfu As String
        Public FedGross As Double
        Public FicaGross As Double
        Public Fica As Double
        Public MedicareGross As Double
        Public Medicare As Double
        Public Fit As Double
        Public Sit As Double
        Public Sdi As Double
        Public Eic As Double
        Public CarAmount As Double
        Public FringeOther As Double
        Public NtxGross As Double
        Public Gli As Double
        Public Sui As Double
        Public NqpNon457 As Double
        Public Nqp457 As Double
        Public Eme As Double
        Public StateGross As Double
        Public RetAddBack As Double
        Public DepCare As Double
        Public LocalGross1 As Double
        Public LocalTax1 As Double
        Public LocalGross2 As Double
        Public LocalTax2 As Double
        Public LocalCode1 As String
        Public LocalCode2 As String
        Public DcCode As String
        Public DcEmpe As Double
        Public DcEmpr As Double
        Public AddDcCode1 As String
        Public AddDcEmpe1 As Double
        Public AddDcEmpr1 As Double
        Public AddDcCode2 As String
        Public AddDcEmpe2 As Double
        Public AddDcEmpr2 As Double
        Public AddDcCode3 As String
        Public AddDcEmpe3 As Double
        Public AddDcEmpr3 As Double
        Public SickPay As Double
        Public Ret1Ts As Double
        Public Ret2Ts As Double
        Public Ret3Ts As Double
        Public Section125 As Double
        Public OtherNtx As Double
        Public UncollOasdi As Double
        Public UncollMedi As Double
        Public CityCode1 As String
        Public CityCode2 As String
        Public CityGross1 As Double
        Public CityTax1 As Double
        Public CityGross2 As Double
        Public CityTax2 As Double
        Public FitAddbackGross As Double
        Public EmployerHsa As Double
        Public SitAddbackGross As Double
        Public Roth401k As Double
        Public Roth403b As Double
        Public EmployerMsa As Double
        Public Seber As Double
        Public AdoptionBen As Double
        ''' <summary>
        ''' A W2REC09 made with the default constructor rather than New(dummy) has RfuAmt set to
        ''' Nothing until something assigns it.
        ''' </summary>
        <ArraySize(9)> Public RfuAmt() As Double
        Public Rfu As String
        ''' <summary>
        ''' These shared layout values are measured by GetSize. Marshal.SizeOf depends only on the
        ''' layout's declared fields and SizeConst widths, not on the data the value holds.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Returns a record length for the given format text: the QDBI layout's marshaled size for
        ''' "QDBI", and the HP layout's size for any other text, including an empty string.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' As in VOL_DEDS.FromString, the text is trimmed and upper-cased here, so "qdbi" or
            ' "QDBI " also selects the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                ' Each branch has its own handler, so the message names GetSizeQDBI or GetSizeMPE
                ' and shows which layout could not be measured.
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class" & ">" & "PERPAY" & " and structure" & ">" & "W2REC09" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class" & ">" & "PERPAY" & " and structure" & ">" & "W2REC09" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'assume it is MPE
                Try
                    ' Empty or unrecognized format text reaches this branch, so callers get the HP
                    ' size rather than an error.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class" & ">" & "PERPAY" & " and structure" & ">" & "W2REC09" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class" & ">" & "PERPAY" & " and structure" & ">" & "W2REC09" & ".  message" & ">" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
