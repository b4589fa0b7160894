' Converts a pay-record structure between typed public fields and a flat fixed-width text record,
' and adds helper routines to the nested QDBIStruct of XPI_D_EMP_PAY_INFO.
' XPI_D_BELRERA_RET_A.AsString pads or blanks each field and passes it to the library converters,
' which fill the shared HPStruct sHPInt. That structure is then marshaled to unmanaged memory and
' read back as one character per byte. FromString runs the reverse path: the text is copied to
' unmanaged ANSI memory, marshaled into sHPInt, and each fixed-width char array is decoded into a
' new record. The QDBI format name is recognised but throws, except in GetSize, and every catch
' block shows a message box before rethrowing as ApplicationException.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure XPI_D_EMP_PAY_INFO

        Private Partial Structure QDBIStruct

            ''' <summary>
            ''' Builds a QDBIStruct from text by copying the text to unmanaged memory as ANSI bytes,
            ''' padded with spaces up to the structure's marshaled size, and marshaling that memory
            ''' into a new value. Me supplies only its type and size; none of its field values carry
            ''' into the result. Characters beyond the marshaled size are copied but never read by
            ''' PtrToStructure.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                'This function will create a structure from a string
                Try
                    Dim ByteLen As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ByteLen)))
                    Dim intermediateStruct As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim newStruct As QDBIStruct = CType(intermediateStruct, QDBIStruct)
                    ' The unmanaged copy can be released here because PtrToStructure has already
                    ' copied its bytes into the managed value.
                    Marshal.FreeHGlobal(ptr)
                    Return newStruct
                Catch ex As Exception
                    ' The user sees the error first, then it is rethrown as ApplicationException;
                    ' the original exception survives only as message and stack-trace text, not as
                    ' InnerException.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Produces exactly one character per byte, using the character Chr gives for each
            ''' value; bytes above 127 map through the system ANSI code page. A Nothing array
            ''' instead yields a string of spaces as long as the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                'This is an internal routine in the internal structure.  It is used to 'cast' a byte array into a string
                Try
                    Dim ByteLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), ByteLen)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        result &= Chr(b).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding is UTF-16 little-endian, so every character becomes two bytes and
            ''' "AB" gives four. That is a different form from the one-byte-per-character text
            ''' ByteArrayToString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'This routine will convert the passed in string into a byte array
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_EMP_PAY_INFO.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure 'QDBIStruct

    End Structure

    Partial Public Structure XPI_D_BELRERA_RET_A
        Implements IMasterfileRetriever
        'Large data items
        Public Shadows Tag As Object
        ''' <summary>
        ''' Holds extra named values outside the fixed record; it is created only by New(dummy), and
        ''' neither AsString nor FromString reads or fills it.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Displayable values of the record. AsString pads each string to the width of the matching
        ''' HPStruct field, and FromString fills them back in the same order.
        ''' </summary>
        Public PilaDiNo As String
        Public PilaYrNo As String
        Public PilaIdNo As String
        Public PilaDiSsn As String
        Public PilaSsn0 As String
        Public PilaSsn As String
        Public PilaWrNo As String
        Public PilaTransCode As String
        Public PilaName As String
        ''' <summary>
        ''' Date fields are value types and can never be Nothing, so AsString converts them with no
        ''' blank fallback; an unset field goes through as the default Date.
        ''' </summary>
        Public PilaDatePerStart As Date
        Public PilaDatePerEnd As Date
        Public PilaSex As String
        Public PilaBirthDate As Date
        Public PilaFiller As String
        Public PilaRfu As String
        Public PilaAuditId As String
        Public PilaAuditDate As Date
        ''' <summary>
        ''' Kept as an Integer here but stored in a 4-character record field through VarToCOMP with
        ''' arguments 8 and 0, and read back with COMPToVar.
        ''' </summary>
        Public PilaAuditTime As Integer

        ''' <summary>
        ''' Fixed-width layout of the record. Each field is a by-value char array whose SizeConst is
        ''' its width, and the fields follow one another in declaration order. The widths add up to
        ''' 160 characters, which at one byte per character is the length of the text record.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilaDiNo() As Char 'Employer Number Reserved.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilaYrNo() As Char 'Year Number Giving Filing
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaIdNo() As Char 'Employer ID Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilaDiSsn() As Char 'Reserved for Social Security Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PilaSsn0() As Char 'Primary Social Security Number digit
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PilaSsn() As Char 'Social Security Number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PilaWrNo() As Char 'Employer Check digit
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilaTransCode() As Char 'T=Terminate   A=Add
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend PilaName() As Char 'Employee Name
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaDatePerStart() As Char 'Starting Period Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaDatePerEnd() As Char 'Ending Period Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PilaSex() As Char 'F=FemaleM=Male
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaBirthDate() As Char 'Date of Birth
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=24)> Friend PilaFiller() As Char 'Place holder name
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PilaRfu() As Char 'Reserved for future use
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaAuditId() As Char 'Audit User Id
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaAuditDate() As Char 'Audit Update Date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PilaAuditTime() As Char 'Audit Update Time

            ''' <summary>
            ''' Allocates an unmanaged buffer of the marshaled size, marshals the structure into it,
            ''' copies the bytes into arr, and turns them into text with one character per byte. The
            ''' Finally block frees the buffer even when marshaling or copying throws.
            ''' </summary>
            Friend Function AsString() As String
                'This returns the structure expressed as a string.  This string is suitable for writing to
                'files or sending over communications lines as required.  It is also a handy way to send it 
                'to a debug routine.  This routine is VERY totally NOT DBI at all.  
                Try
                    Dim ByteLen As Integer = Marshal.SizeOf(Me)
                    Dim arr As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(ByteLen)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, ByteLen)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Me supplies only its type and size, so the result depends on str alone. A
            ''' 100-character string is padded to 160 before the copy, while extra characters in a
            ''' longer string are copied but ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                'This function will create a structure from a string
                Try
                    Dim ByteLen As Integer = Marshal.SizeOf(Me)
                    ' Each character becomes one ANSI byte, so character n of str lands at
                    ' byte n of the record. PtrToStructure reads a full record's worth of
                    ' bytes from this copy, so a shorter str is first padded with spaces to
                    ' the whole record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ByteLen)))
                    Dim intermediateStruct As Object = Marshal.PtrToStructure(ptr, Me.GetType())
                    Dim newStruct As HPStruct = CType(intermediateStruct, HPStruct)
                    Dim tempStruct As HPStruct = newStruct
                    ' Freed only after PtrToStructure has copied the bytes out, so the returned
                    ' structure does not depend on this memory.
                    Marshal.FreeHGlobal(ptr)
                    Return tempStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so 160 bytes become 160
            ''' characters. A Nothing array gives a string of spaces as long as the marshaled size
            ''' of sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                'This is an internal routine in the internal structure.  It is used to 'cast' a byte array into a string
                Try
                    Dim ByteLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), ByteLen)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        result &= Chr(b).ToString
                    Next
                    Return result
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, which is not the one-byte-per-character
            ''' form that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'This routine will convert the passed in string into a byte array
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure  'HPStruct

        Private Partial Structure QDBIStruct

            ''' <summary>
            ''' The only member QDBIStruct declares in this structure; GetSize("QDBI") measures its
            ''' marshaled size.
            ''' </summary>
            Private Dummy As String

        End Structure 'QDBIStruct

        ''' <summary>
        ''' Shared scratch record for every AsString and FromString call on any instance. Each call
        ''' overwrites it and then reads it back, so calls from different threads must not overlap.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' Used only for sizing in GetSize; no conversion in this structure fills it.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this constructor takes a
        ''' string that is never used. Its only job is to create Tag and ExtraData; a record
        ''' made with New XPI_D_BELRERA_RET_A() leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The format name is trimmed and upper-cased, so " qdbi " selects the QDBI size. Any other
        ''' value, including a blank one, returns the size of the fixed-width HPStruct record.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            'Returns size of fixed length data structure.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Copies Me's fields into the shared sHPInt one by one, then serializes sHPInt into flat
        ''' text. The format name is matched after trimming and upper-casing, so "qdbi" also reaches
        ''' the unsupported branch and throws.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Returns stuctures fields in string
            'Different formats are supported and will be indicated by the optional parm
            Dim DataFormat As String

            DataFormat = Trim(UCase(DataFormatString))

            If DataFormat = "QDBI" Then
                'Setup to handle QDBI
                'NOTE:  Future development
                Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

            Else
                Try
                    'Setup to handle data the old way using fixed length strings and such
                    With sHPInt
                        ' Each string field follows the same rule. PadRight fills a shorter value
                        ' with spaces up to the field width, so PilaName "SMITH" becomes SMITH
                        ' followed by 25 spaces. Nothing becomes all spaces, and a longer value is
                        ' not cut by PadRight but passed on whole, with the width, to
                        ' VBStrToHPStr.
                        If PilaDiNo IsNot Nothing Then
                            .PilaDiNo = VBStrToHPStr(PilaDiNo.PadRight(2), 2)
                        Else
                            .PilaDiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If PilaYrNo IsNot Nothing Then
                            .PilaYrNo = VBStrToHPStr(PilaYrNo.PadRight(2), 2)
                        Else
                            .PilaYrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If PilaIdNo IsNot Nothing Then
                            .PilaIdNo = VBStrToHPStr(PilaIdNo.PadRight(4), 4)
                        Else
                            .PilaIdNo = VBStrToHPStr(Space(4), 4)
                        End If
                        If PilaDiSsn IsNot Nothing Then
                            .PilaDiSsn = VBStrToHPStr(PilaDiSsn.PadRight(2), 2)
                        Else
                            .PilaDiSsn = VBStrToHPStr(Space(2), 2)
                        End If
                        If PilaSsn0 IsNot Nothing Then
                            .PilaSsn0 = VBStrToHPStr(PilaSsn0.PadRight(1), 1)
                        Else
                            .PilaSsn0 = VBStrToHPStr(Space(1), 1)
                        End If
                        If PilaSsn IsNot Nothing Then
                            .PilaSsn = VBStrToHPStr(PilaSsn.PadRight(9), 9)
                        Else
                            .PilaSsn = VBStrToHPStr(Space(9), 9)
                        End If
                        If PilaWrNo IsNot Nothing Then
                            .PilaWrNo = VBStrToHPStr(PilaWrNo.PadRight(8), 8)
                        Else
                            .PilaWrNo = VBStrToHPStr(Space(8), 8)
                        End If
                        If PilaTransCode IsNot Nothing Then
                            .PilaTransCode = VBStrToHPStr(PilaTransCode.PadRight(2), 2)
                        Else
                            .PilaTransCode = VBStrToHPStr(Space(2), 2)
                        End If
                        If PilaName IsNot Nothing Then
                            .PilaName = VBStrToHPStr(PilaName.PadRight(30), 30)
                        Else
                            .PilaName = VBStrToHPStr(Space(30), 30)
                        End If
                        ' Dates go through VBDateToCOMP into the 4-character date fields; the same
                        ' converter handles PilaBirthDate and PilaAuditDate below.
                        .PilaDatePerStart = VBDateToCOMP(PilaDatePerStart)
                        .PilaDatePerEnd = VBDateToCOMP(PilaDatePerEnd)
                        If PilaSex IsNot Nothing Then
                            .PilaSex = VBStrToHPStr(PilaSex.PadRight(2), 2)
                        Else
                            .PilaSex = VBStrToHPStr(Space(2), 2)
                        End If
                        .PilaBirthDate = VBDateToCOMP(PilaBirthDate)
                        If PilaFiller IsNot Nothing Then
                            .PilaFiller = VBStrToHPStr(PilaFiller.PadRight(24), 24)
                        Else
                            .PilaFiller = VBStrToHPStr(Space(24), 24)
                        End If
                        If PilaRfu IsNot Nothing Then
                            .PilaRfu = VBStrToHPStr(PilaRfu.PadRight(50), 50)
                        Else
                            .PilaRfu = VBStrToHPStr(Space(50), 50)
                        End If
                        If PilaAuditId IsNot Nothing Then
                            .PilaAuditId = VBStrToHPStr(PilaAuditId.PadRight(4), 4)
                        Else
                            .PilaAuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        .PilaAuditDate = VBDateToCOMP(PilaAuditDate)
                        ' Unlike the text and date fields, the audit time goes through VarToCOMP
                        ' with the extra arguments 8 and 0.
                        .PilaAuditTime = VarToCOMP(PilaAuditTime, 8, 0)
                    End With

                    ' The result comes from the shared sHPInt just filled above, so this call must
                    ' finish before another call changes it.
                    Return sHPInt.AsString

                Catch ex As Exception
                    ' Any converter or marshaling failure above ends here and is shown, then
                    ' rethrown with the same text.
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Does not read Me's fields; it always returns a new record. The new record is built with
        ''' the dummy-string constructor, so its Tag and ExtraData exist, and its fields come only
        ''' from str.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As XPI_D_BELRERA_RET_A
            'This function will create a structure from a string
            'In addition, when reading HP Style data, reads "And Convert" to Displayable Data.
            Try
                'Setup the return variable
                Dim ReturnStruct As New XPI_D_BELRERA_RET_A("dummy")

                'Figure out what we are converting
                Dim DataFormat As String
                DataFormat = Trim(UCase(DataFormatString))

                ' Like AsString, only the trimmed, upper-cased name QDBI is rejected; every other
                ' value, including a blank one, is parsed as the fixed-width record.
                If DataFormat = "QDBI" Then
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Else
                    'Fill the ReturnValue with the structure Data
                    sHPInt = sHPInt.FromString(str)
                    ' sHPInt was just overwritten from str. Each char array is turned into a
                    ' String and decoded in the order AsString writes: text fields by
                    ' HPStrToVBStr, the four date fields by COMPToVBDate, and the audit time by
                    ' COMPToVar.
                    ReturnStruct.PilaDiNo = HPStrToVBStr(New String(sHPInt.PilaDiNo))
                    ReturnStruct.PilaYrNo = HPStrToVBStr(New String(sHPInt.PilaYrNo))
                    ReturnStruct.PilaIdNo = HPStrToVBStr(New String(sHPInt.PilaIdNo))
                    ReturnStruct.PilaDiSsn = HPStrToVBStr(New String(sHPInt.PilaDiSsn))
                    ReturnStruct.PilaSsn0 = HPStrToVBStr(New String(sHPInt.PilaSsn0))
                    ReturnStruct.PilaSsn = HPStrToVBStr(New String(sHPInt.PilaSsn))
                    ReturnStruct.PilaWrNo = HPStrToVBStr(New String(sHPInt.PilaWrNo))
                    ReturnStruct.PilaTransCode = HPStrToVBStr(New String(sHPInt.PilaTransCode))
                    ReturnStruct.PilaName = HPStrToVBStr(New String(sHPInt.PilaName))
                    ReturnStruct.PilaDatePerStart = COMPToVBDate(New String(sHPInt.PilaDatePerStart))
                    ReturnStruct.PilaDatePerEnd = COMPToVBDate(New String(sHPInt.PilaDatePerEnd))
                    ReturnStruct.PilaSex = HPStrToVBStr(New String(sHPInt.PilaSex))
                    ReturnStruct.PilaBirthDate = COMPToVBDate(New String(sHPInt.PilaBirthDate))
                    ReturnStruct.PilaFiller = HPStrToVBStr(New String(sHPInt.PilaFiller))
                    ReturnStruct.PilaRfu = HPStrToVBStr(New String(sHPInt.PilaRfu))
                    ReturnStruct.PilaAuditId = HPStrToVBStr(New String(sHPInt.PilaAuditId))
                    ReturnStruct.PilaAuditDate = COMPToVBDate(New String(sHPInt.PilaAuditDate))
                    ' COMPToVar gets the extra argument 0, matching the 0 that AsString passes to
                    ' VarToCOMP for this field.
                    ReturnStruct.PilaAuditTime = COMPToVar(New String(sHPInt.PilaAuditTime), 0)
                    Return ReturnStruct
                End If

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>XPI_D_BELRERA_RET_A.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is ignored; the text always comes from Me's own fields.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns a new record boxed as the interface; Me's fields stay unchanged, though the
        ''' shared sHPInt is overwritten.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

    End Structure

End Class
