' Converts one fixed-width 578-byte text record to and from a marshalled structure, so the whole
' record can be read or written as a single string. HPStruct lays the record out as character
' arrays in declaration order: six 2-character fields, ten 30-character descriptions, ten pairs of
' 1-character status codes, then ten each of counters, source ids, audit ids, audit dates and
' audit times, and five trailing fields. AsString marshals the structure into unmanaged memory and
' turns each byte into one character. FromString pads a string to the record width and marshals it
' back into a new HPStruct. The enclosing structure meets IMasterfileRetriever by passing the
' format string on to its own AsString and FromString overloads.
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared


Partial Public Class BDEVOL


    Partial Public Structure D_MDL_CONTROL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Declaration order is byte order in the record: each Char array marshals to its SizeConst
        ''' bytes with no gaps, and the widths add up to 578 (12 + 300 + 20 + 20 + 80 + 40 + 40 + 40
        ''' + 26). Adding, removing or resizing a field moves every later offset and changes the
        ''' record width.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Offsets 0-1; the six 2-character fields through ModelType fill bytes 0-11.
            ''' StructureToPtr rejects an array shorter than its SizeConst, so any array set on this
            ''' structure needs its full declared length.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char                                                      '// Division Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char                                                      '// Year Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Model() As Char                                                     '// Model Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo2() As Char                                                     '// Division Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo2() As Char                                                     '// Year Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend ModelType() As Char                                                 '// Model Type (V)olume, (F)ixed, (S)emi
            ''' <summary>
            ''' The ten descriptions are 30 bytes each, from offset 12 (Desc_1 at 12-41) through
            ''' offset 311 (Desc_10 at 282-311).
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_1() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_2() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_3() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_4() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_5() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_6() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_7() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_8() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_9() As Char                                                    '// Description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc_10() As Char                                                   '// Description
            ''' <summary>
            ''' Twenty 1-byte status codes fill offsets 312-331. They alternate by slot: Status11
            ''' and Status21 are the code 1 and code 2 for slot 1, Status12 and Status22 for slot 2,
            ''' and so on up to Status110 and Status210.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status11() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status21() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status12() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status22() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status13() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status23() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status14() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status24() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status15() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status25() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status16() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status26() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status17() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status27() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status18() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status28() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status19() As Char                                                  '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status29() As Char                                                  '// Status Code 2
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status110() As Char                                                 '// Status Code 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status210() As Char                                                 '// Status Code 2
            ''' <summary>
            ''' Ten 2-byte counters fill offsets 332-351, with Counter_1 at 332-333.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_1() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_2() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_3() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_4() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_5() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_6() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_7() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_8() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_9() As Char                                                 '// Counter
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Counter_10() As Char                                                '// Counter
            ''' <summary>
            ''' Ten 8-byte source ids fill offsets 352-431, with SourceId_1 at 352-359.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_1() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_2() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_3() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_4() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_5() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_6() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_7() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_8() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_9() As Char                                                '// Source Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend SourceId_10() As Char                                               '// Source Id
            ''' <summary>
            ''' Ten 4-byte audit ids fill offsets 432-471.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_1() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_2() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_3() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_4() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_5() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_6() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_7() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_8() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_9() As Char                                                 '// Audit Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId_10() As Char                                                '// Audit Id
            ''' <summary>
            ''' Ten 4-byte audit dates fill offsets 472-511, held as four raw characters with no
            ''' date parsing here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_1() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_2() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_3() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_4() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_5() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_6() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_7() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_8() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_9() As Char                                               '// Audit Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditDate_10() As Char                                              '// Audit Date
            ''' <summary>
            ''' Ten 4-byte audit times fill offsets 512-551.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_1() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_2() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_3() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_4() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_5() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_6() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_7() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_8() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_9() As Char                                               '// Audit Time
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime_10() As Char                                              '// Audit Time
            ''' <summary>
            ''' The trailing fields are Expense at 552-559, Revenue at 560-567, Fte at 568-571,
            ''' AcCount at 572-575 and LinkedToModel at 576-577, which ends the record at 578 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Expense() As Char                                                   '// Expense
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Revenue() As Char                                                   '// Revenue
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Fte() As Char                                                       '// Fte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AcCount() As Char                                                   '// Max A/c Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend LinkedToModel() As Char                                             '// Linked To Model?

            ' --- Function to convert the Strucuture into a String ----------
            Friend Function AsString() As String
                ' Any failure shows a message box and is then rethrown, so a caller on a thread
                ' with no UI still gets a blocking dialog before the exception arrives.
                Try
                    ' SizeOf gives the unmanaged, marshalled size (578 bytes), not the managed
                    ' size of the structure with its array references. That byte count sets both
                    ' the buffer and the array.
                    Dim len As Integer = SizeOf(Me)
                    ' VB array bounds are upper bounds, so len - 1 gives exactly len bytes.
                    Dim arr(SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ' AllocHGlobal returns uninitialised memory of the marshalled size;
                    ' StructureToPtr fills all of it.
                    ptr = AllocHGlobal(len)
                    Try
                        ' Each Char array is written as single bytes at the offsets listed on the
                        ' fields, so the buffer holds the record exactly as it will be stored.
                        StructureToPtr(Me, ptr, True)
                        ' The bytes are copied into the managed array before the buffer is released
                        ' below. Reading after FreeHGlobal would touch freed memory.
                        Copy(ptr, arr, 0, len)
                    Finally
                        ' The Finally frees the buffer even when StructureToPtr or Copy throws, so
                        ' a failed conversion does not keep unmanaged memory.
                        FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the returned string is as long as the
                    ' byte count: 578 characters for this layout.
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The new ApplicationException carries only the text of the original message
                    ' and stack trace and does not set an InnerException, so the original
                    ' exception type is lost to callers.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try



            End Function

            ' --- Function to convert a String into the Strucuture structure of this object ---
            Friend Function FromString(str As String) As HPStruct
                ' This method does not change the instance it is called on; the parsed record
                ' comes back only as the return value.
                Try
                    ' The width padded to below comes from the same marshalled size that AsString
                    ' uses, so a string from AsString fills the record exactly.
                    Dim len As Integer = SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character plus a terminating null.
                    ' PtrToStructure then reads SizeOf(Me) bytes (578), so a shorter str is first
                    ' padded with spaces to the full record width.
                    Dim ptr As IntPtr = StringToHGlobalAnsi(If(str Is Nothing, Nothing, str.PadRight(len)))
                    ' Me.GetType() is HPStruct, so PtrToStructure reads one record width from the
                    ' buffer and builds a fresh boxed HPStruct from it.
                    Dim tmpobj = PtrToStructure(ptr, Me.GetType())
                    ' When PtrToStructure yields Nothing, a default HPStruct is returned instead,
                    ' and all of its arrays are Nothing rather than space-filled.
                    Dim obj As HPStruct = If(tmpobj Is Nothing, (New HPStruct), DirectCast(tmpobj, HPStruct))
                    ' The buffer is released only after PtrToStructure has copied the bytes into
                    ' managed arrays, which the returned structure then holds on its own.
                    FreeHGlobal(ptr)
                    Return obj
                Catch ex As Exception
                    ' Like AsString, it reports the failure in a message box and rethrows it as an
                    ' ApplicationException that holds only the message and stack trace text.
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try


            End Function

            ' --- Private Function to convert a Byte Array into a String for Writing to the Database ---
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                ' A non-empty array is turned into a string of the same length, one character per
                ' byte.
                Try
                    ' The width is measured even when byteArray is present, but it is used only in
                    ' the Nothing branch below.
                    Dim len As Integer = SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a single space, so a missing array gives a run of spaces of
                        ' that width instead of an empty string or Nothing.
                        Return New String(CChar(Space(1)), len)
                    End If
                    Dim sb As New StringBuilder
                    ' Chr maps bytes 0-127 to the matching ASCII characters; bytes 128-255 are
                    ' mapped through the current ANSI code page, so those characters depend on the
                    ' culture the program runs under.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ' With no separators or trimming, trailing spaces in fields such as the last
                    ' description are kept, which keeps the record at full width.
                    Return sb.ToString
                Catch ex As Exception
                    ' Errors here are reported in a message box and then rethrown as an
                    ' ApplicationException, the same way as in the other conversions.
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ' --- Private Function to convert a String into a Byte Array when Reading from the Database ---
            Private Shared Function StringToByteArray(str As String) As Byte()
                ' A null str makes GetBytes throw; the Catch below reports it and rethrows it as
                ' an ApplicationException.
                Try
                    ' UnicodeEncoding is UTF-16 little-endian, and GetBytes writes no byte-order
                    ' mark.
                    Dim enc As New UnicodeEncoding
                    ' Each character becomes two bytes, so a 578-character record gives 1156
                    ' bytes; this is not the one-byte-per-character form that AsString builds.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' The obj argument is never read; the text always comes from this instance through the
        ''' AsString overload that takes a format string.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function


        ''' <summary>
        ''' The structure is returned boxed as IMasterfileRetriever, so changes through that
        ''' reference do not reach the caller's copy.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Me here is the outer structure, so this calls its two-argument FromString with the
            ' format string, not the one-argument HPStruct version above.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure

End Class
