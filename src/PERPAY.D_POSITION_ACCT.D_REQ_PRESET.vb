' Maps fixed-width text records onto the public fields of D_POSITION_ACCT, using one of two record
' layouts: QDBI when the format name trims and upper-cases to "QDBI", and HP for any other name.
' D_POSITION_ACCT.FromString pads the text and marshals it into a private fixed-layout structure
' (QDBIStruct or HPStruct), stores that in a shared field, then turns each Char array into a typed
' field through QSSHPNET converters. The IMasterfileRetriever members pass through FromString and
' AsString, so callers can read and write records through the interface. D_REQ_PRESET holds its
' own plain fields and reports the record width for each layout through GetSize. Each Catch block
' shows a message box and then rethrows an ApplicationException that carries the message and stack
' trace text.
Imports LorroZo.TELTANORNetBase


Partial Public Class PERPAY


    Partial Structure D_POSITION_ACCT
        Implements IMasterfileRetriever
        ''' <summary>
        ''' FromString fills each of these fields from the matching Char array of the parsed layout.
        ''' A field added here therefore needs a matching array in both HPStruct and QDBIStruct and
        ''' a conversion line in each branch.
        ''' </summary>
        Public Dist As String
        Public Year As String
        ''' <summary>
        ''' Both layouts give this field 6 characters and read it with HPUnsignedNumToVar; the
        ''' converter's result is assigned to Integer.
        ''' </summary>
        Public Code As Integer
        Public Acctclass As String
        ''' <summary>
        ''' The HP layout keeps this field in 4 characters and reads it with COMP3ToVar; the QDBI
        ''' layout keeps it in 8 and reads it with QDBISignedNumToVar.
        ''' </summary>
        Public Percent As Double
        Public WkLocFlag As String
        ''' <summary>
        ''' DateStart, DateEnd and AuditDate come from 4-character fields through COMPToVBDate in
        ''' the HP layout, and from 8-character fields through HPUnsignedNumToVBDate in the QDBI
        ''' layout.
        ''' </summary>
        Public DateStart As Date
        Public DateEnd As Date
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        '
        Public Function FromString(str As String, DataFormatString As String) As D_POSITION_ACCT
            ' Builds a new D_POSITION_ACCT and leaves this instance unchanged. The only state it
            ' changes is the shared parsed-layout field of the branch taken, which holds the last
            ' record parsed until the next call.
            Try
                Dim o As New D_POSITION_ACCT(Nothing)
                '
                Select Case Trim(UCase(DataFormatString))
                    ' Trim and UCase make the match ignore case and surrounding spaces, so " qdbi
                    ' " selects this branch. An empty name or any other name, such as "MPE", falls
                    ' to Case Else.
                    Case "QDBI"
                        ' The text is parsed into the 113-character QDBI layout and kept in the
                        ' shared field so the lines below can read its arrays. Each array is
                        ' wrapped in New String before conversion.
                        sQDBIInt = sQDBIInt.FromString(str)
                        '
                        o.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        ' Year is 4 characters in this layout and is read with QDBIYearToVBStr,
                        ' while the HP branch reads its 2 characters with HPStrToVBStr.
                        o.Year = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.Year), "XX")
                        o.Code = QSSHPNET.HPUnsignedNumToVar((New String(sQDBIInt.Code)), 0)
                        o.Acctclass = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Acctclass))
                        o.Percent = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Percent), 4)
                        o.WkLocFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WkLocFlag))
                        o.DateStart = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStart))
                        o.DateEnd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateEnd))
                        o.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        o.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        ' AuditTime is 8 characters here and 4 in the HP layout; both paths assign
                        ' the result to an Integer.
                        o.AuditTime = QSSHPNET.HPUnsignedNumToVar((New String(sQDBIInt.AuditTime)), 0)
                    Case Else
                        ' Any other format name parses the 76-character HP layout into its own
                        ' shared field and leaves the QDBI shared field as it was.
                        sHPInt = sHPInt.FromString(str)
                        '
                        o.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        o.Year = QSSHPNET.HPStrToVBStr(New String(sHPInt.Year))
                        o.Code = QSSHPNET.HPUnsignedNumToVar((New String(sHPInt.Code)), 0)
                        o.Acctclass = QSSHPNET.HPStrToVBStr(New String(sHPInt.Acctclass))
                        ' This branch reads its 4-character numeric and date fields with
                        ' COMP3ToVar, COMPToVBDate and COMPToVar. Text fields such as Acctclass
                        ' (40 characters here, 50 in QDBI) go through HPStrToVBStr in both
                        ' branches.
                        o.Percent = QSSHPNET.COMP3ToVar(New String(sHPInt.Percent), 3, 4)
                        o.WkLocFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.WkLocFlag))
                        o.DateStart = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStart))
                        o.DateEnd = QSSHPNET.COMPToVBDate(New String(sHPInt.DateEnd))
                        o.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        o.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        o.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                End Select
                ' Reached only when every conversion succeeded. A converter exception jumps to the
                ' Catch, so a partly filled result is never returned.
                Return o
            Catch e As Exception
                ' The message box blocks until it is dismissed. The error is then rethrown as an
                ' ApplicationException whose text embeds the original message and stack trace; the
                ' original exception is not set as InnerException.
                MsgBox("Error in Public FromString.  " & _
                      "Class>PERPAY" & _
                      " and structure>D_POSITION_ACCT.  " & _
                      "message>" & e.Message.ToString() & _
                      "<stacktrace>" & e.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  " & _
                "Class>PERPAY" & _
                " and structure>D_POSITION_ACCT.  " & _
                "message>" & e.Message.ToString() & _
                 "<stacktrace>" & e.StackTrace.ToString())
            End Try
        End Function '(FromString) 

        ''' <summary>
        ''' Ignores obj and writes this instance through AsString with the given format, so it must
        ''' be called on the value to be written.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new structure from FromString boxed as IMasterfileRetriever. This instance
        ''' is not modified, so the caller must keep the returned value.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Fixed-width HP layout: eleven Char arrays totalling 2+2+6+40+4+2+4+4+4+4+4 = 76
        ''' characters. The ByValArray sizes fix each field's offset, so changing one size shifts
        ''' every field after it.
        ''' </summary>
        Private Structure HPStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend Year() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=40)>
            Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Percent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend WkLocFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DateStart() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend DateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditTime() As Char
            '
            Friend Function AsString() As String
                Try
                    ' SizeOf comes from the declared layout, so it is 76 whatever values the
                    ' arrays hold.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me) ' Gets struct size
                    Dim array((System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte ' Allocs Byte array
                    ' The unmanaged buffer is one record long, and the inner Finally frees it even
                    ' when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        ' StructureToPtr writes each Char array as single-byte characters at its
                        ' fixed offset. Copy then moves those bytes into the managed array.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, array, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is 76 characters
                    ' long.
                    Return ByteArrayToString(array)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(AsString) 

            '
            Friend Function FromString(str As String) As HPStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is converted to ANSI in a new buffer, and PtrToStructure then
                    ' reads a whole record from that buffer, so a shorter str is first padded with
                    ' spaces to the full 76-character record.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads exactly SizeOf bytes, so characters past the record
                    ' length are ignored. An 80-character str gives the same structure as its
                    ' first 76 characters.
                    Dim o = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When str is Nothing, StringToHGlobalAnsi returns a zero pointer and
                    ' PtrToStructure returns Nothing. In that case a default HPStruct, whose
                    ' arrays are Nothing, is returned instead.
                    Dim s As HPStruct = If((o Is Nothing), New HPStruct, CType(o, HPStruct))
                    ' FreeHGlobal does nothing for a zero pointer, so the Nothing case needs no
                    ' separate path.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    '
                    Return s
                    '
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                    '
                End Try
            End Function '(FromString)
            '
            '
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The size is taken from the shared HP instance and is used only when the
                    ' array is Nothing.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' A missing array becomes a blank record of 76 spaces.
                        Return New String(Space(1), size)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            ' Chr maps byte values 0 to 127 directly and higher values through the
                            ' current ANSI code page, giving one character per byte.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(ByteArrayToString)
            '
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character (UTF-16), so a 76-character
                    ' string gives 152 bytes. By contrast, ByteArrayToString reads one byte per
                    ' character.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(StringToByteArray)

        End Structure '(HPStruct) 

        ''' <summary>
        ''' Fixed-width QDBI layout: 3+4+6+50+8+2+8+8+8+8+8 = 113 characters. Every field is wider
        ''' than in the HP layout except Code (6) and WkLocFlag (2).
        ''' </summary>
        Private Structure QDBIStruct
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Year() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend Code() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend Acctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend Percent() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend WkLocFlag() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateStart() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend DateEnd() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditTime() As Char
            '
            Friend Function AsString() As String
                Try
                    ' Uses the same marshalling steps as HPStruct.AsString and gives a
                    ' 113-character string with one character per byte.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me) ' Gets struct size
                    Dim array((System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1)) As Byte ' Allocs Byte array
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, array, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(array)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(AsString) 

            '
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' As in the HP layout, a shorter str is padded with spaces to the full
                    ' 113-character record, because PtrToStructure reads the whole structure from the
                    ' converted buffer.
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' As in HPStruct, input longer than 113 characters is cut to its first 113,
                    ' and a Nothing str gives a default QDBIStruct.
                    Dim o = System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim s As QDBIStruct = If((o Is Nothing), New QDBIStruct, CType(o, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    '
                    Return s
                    '
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                    '
                End Try
            End Function '(FromString)
            '
            '
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' Sized from the shared QDBI instance, so a Nothing array becomes 113 spaces.
                    Dim size As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return New String(Space(1), size)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(ByteArrayToString)
            '
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' Two bytes per character, so a 113-character record becomes 226 bytes.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                           "Class>PERPAY" & _
                           " and structure>D_POSITION_ACCT.  " & _
                           "message>" & e.Message.ToString() & _
                           "<stacktrace>" & e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                    "Class>PERPAY" & _
                    " and structure>D_POSITION_ACCT.  " & _
                    "message>" & e.Message.ToString() & _
                     "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function '(StringToByteArray)
            '
        End Structure '(QDBIStruct) 

    End Structure '(D_POSITION_ACCT) 

    Partial Public Structure D_REQ_PRESET
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData let callers attach their own data next to the record fields; ExtraData
        ''' is keyed by String.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' Starts False in both constructors, and no method here changes it.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' These PatRp fields, including the ten numbered PatRpReq and PatRpReqType pairs, are
        ''' plain public fields that nothing here fills or checks.
        ''' </summary>
        Public PatRpDi As String
        Public PatRpCode As String
        Public PatRpReq1 As String
        Public PatRpReqType1 As String
        Public PatRpReq2 As String
        Public PatRpReqType2 As String
        Public PatRpReq3 As String
        Public PatRpReqType3 As String
        Public PatRpReq4 As String
        Public PatRpReqType4 As String
        Public PatRpReq5 As String
        Public PatRpReqType5 As String
        Public PatRpReq6 As String
        Public PatRpReqType6 As String
        Public PatRpReq7 As String
        Public PatRpReqType7 As String
        Public PatRpReq8 As String
        Public PatRpReqType8 As String
        Public PatRpReq9 As String
        Public PatRpReqType9 As String
        Public PatRpReq10 As String
        Public PatRpReqType10 As String
        Public PatRpAuditId As String
        Public PatRpAuditDate As Date
        Public PatRpAuditTime As Integer
        ''' <summary>
        ''' These shared instances are used only for Marshal.SizeOf in GetSize. The size depends on
        ''' the declared layout, not on what the arrays hold, so their Nothing arrays do not affect
        ''' it.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        '
        Public Sub New(ByVal dummy As String)
            ' The dummy argument is not read. Only this constructor creates Tag and ExtraData; a
            ' structure made with the parameterless form has both set to Nothing.
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
        End Sub
        '
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' Trimmed and upper-cased comparison, as in FromString in D_POSITION_ACCT. "QDBI",
            ' "qdbi" or " QDBI" returns the QDBI size, and any other value returns the HP size.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    ' A SizeOf failure shows the message box and rethrows as ApplicationException,
                    ' so GetSize never returns a fallback size.
                    Try
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    Catch e As Exception
                        MsgBox("Error in GetSizeQDBI.  " & _
                               "Class>PERPAY" & _
                               " and structure>D_REQ_PRESET.  " & _
                               "message>" & e.Message.ToString() & _
                               "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                        "Class>PERPAY" & _
                        " and structure>D_REQ_PRESET.  " & _
                        "message>" & e.Message.ToString() & _
                         "<stacktrace>" & e.StackTrace.ToString)
                    End Try
                Case Else   'MPE
                    Try
                        ' Any other format name, including an empty one, gets the HP structure's
                        ' size.
                        Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    Catch e As Exception
                        MsgBox("Error in GetSizeMPE.  " & _
                               "Class>PERPAY" & _
                               " and structure>D_REQ_PRESET.  " & _
                               "message>" & e.Message.ToString() & _
                               "<stacktrace>" & e.StackTrace.ToString())
                        Throw New ApplicationException("Error in GetSizeMPE.  " & _
                        "Class>PERPAY" & _
                        " and structure>D_REQ_PRESET.  " & _
                        "message>" & e.Message.ToString() & _
                         "<stacktrace>" & e.StackTrace.ToString)
                    End Try
            End Select
        End Function '(GetSize)

    End Structure '(D_REQ_PRESET) 
End Class '(PERPAY) 
