Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class PERPAY


    Partial Public Structure PYH_D_WARRANT_PCA
        Implements IMasterfileRetriever


        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Parses one fixed-width record text into a new QDBIStruct of this structure's layout.
            ''' Me is used only to measure the layout and to name the target type, and it is not
            ''' changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    ' Marshal.SizeOf gives the unmanaged byte size of the layout, which is how
                    ' much of the converted input is read.
                    Dim ss As Integer = Marshal.SizeOf(Me)

                    ' PadRight lengthens a short input so the ANSI buffer holds at least the ss
                    ' bytes read from it, but it never shortens a long one, so only the first ss
                    ' bytes of a longer input are used. A Nothing input is passed on unpadded.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ss)))
                    ' PtrToStructure copies the buffer into a fresh structure field by field, so
                    ' the result no longer depends on the unmanaged memory.
                    Dim t As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)

                    Return t

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Turns a marshaled byte copy into text with one character per byte via Chr. Zero
            ''' bytes are kept as characters, so the text length equals the byte count.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim ss As Integer = Marshal.SizeOf(sQDBIInt)
                    ' With no array, the result is a blank string as long as the marshaled size of
                    ' sQDBIInt.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), ss)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so the
            ''' result is twice as long as the string and is not the one-byte-per-character form
            ''' that ByteArrayToString reads. A Nothing string makes GetBytes throw, which ends in
            ''' the Catch below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCA.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

    Partial Public Structure PYH_D_WARRANT_PCB
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Not read or written by the serialization code; only the dummy-argument constructor sets
        ''' it.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Holds values outside the fixed record. No shown conversion touches it, so its contents
        ''' do not survive a round trip through AsString and FromString.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' No shown code sets this, and records returned by FromString leave it False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' Written to an 8-character field in both layouts, and blank-filled when Nothing.
        ''' </summary>
        Public DwbWrNo As String
        ''' <summary>
        ''' Takes 4 characters in both layouts.
        ''' </summary>
        Public DwbSeqNo As String
        ''' <summary>
        ''' Takes 512 characters in the wide layout and 256 in the short one.
        ''' </summary>
        Public DwbData As String
        ''' <summary>
        ''' Takes 8 characters in the wide layout and 4 in the short one.
        ''' </summary>
        Public DwbAuditId As String
        ''' <summary>
        ''' Encoded and decoded by paired QSSHPNET calls that differ by layout:
        ''' VBDateToHPUnsignedNum with HPUnsignedNumToVBDate, and VBDateToCOMP with COMPToVBDate.
        ''' </summary>
        Public DwbAuditDate As Date
        ''' <summary>
        ''' Paired the same way: VarToHPUnsignedNum with HPUnsignedNumToVar, and VarToCOMP with
        ''' COMPToVar.
        ''' </summary>
        Public DwbAuditTime As Integer

        ''' <summary>
        ''' Shared by every instance of this structure. AsString fills these fields and then
        ''' serializes them, and FromString replaces them with the parsed record, so their content
        ''' only reflects the latest call. GetSize reads only their layout, which does not depend on
        ''' content.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        ''' <summary>
        ''' GetSize measures this shared value, so the wide size is available without building a
        ''' record.
        ''' </summary>
        Private Shared sQDBIInt As QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this argument
        ''' only exists to allow a constructor that sets up Tag and ExtraData. A structure created
        ''' without it leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Tag gets an empty Object placeholder, and ExtraData gets an empty dictionary that
            ' callers can add to without a null check.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the byte length of one record in the chosen layout: 548 for QDBI and 280
        ''' otherwise, because the marshaled Char arrays use one-byte ANSI characters. This is the
        ''' length of the text AsString returns and the length FromString pads its input to.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
            ' also selects the wide size here. Any other value returns the short layout's size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Copies this record's six fields into the shared layout structure for the chosen format,
        ''' then serializes that structure, so the returned text is exactly as long as GetSize
        ''' reports for the same token.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Each branch either assigns str or throws, so the Return at the end never sees it
            ' unset.
            Dim str As String
            Dim temp As String

            ' Format tokens are trimmed and compared without regard to case; anything other than
            ' "QDBI", including an empty value, falls through to the short layout.
            temp = Trim(UCase(DataFormatString))

            If temp = "QDBI" Then
                Try
                    ' The With block writes into the shared sQDBIInt, and all six of its fields
                    ' are overwritten before serializing, so nothing from an earlier call leaks
                    ' into this text.
                    With sQDBIInt
                        ' Values shorter than the field width are padded with spaces so the record
                        ' keeps its fixed width. Nothing becomes an all-blank field.
                        If DwbWrNo IsNot Nothing Then
                            ' PadRight never shortens, so a value longer than 8 characters reaches
                            ' VBStrToHPStr at its full length, with the width 8 passed alongside
                            ' it.
                            .DwbWrNo = QSSHPNET.VBStrToHPStr(DwbWrNo.PadRight(8), 8)
                        Else
                            .DwbWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If DwbSeqNo IsNot Nothing Then
                            .DwbSeqNo = QSSHPNET.VBStrToHPStr(DwbSeqNo.PadRight(4), 4)
                        Else
                            .DwbSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If DwbData IsNot Nothing Then
                            ' For example, a 10-character DwbData is padded here to 512
                            ' characters, 502 of them spaces.
                            .DwbData = QSSHPNET.VBStrToHPStr(DwbData.PadRight(512), 512)
                        Else
                            .DwbData = QSSHPNET.VBStrToHPStr(Space(512), 512)
                        End If

                        If DwbAuditId IsNot Nothing Then
                            .DwbAuditId = QSSHPNET.VBStrToHPStr(DwbAuditId.PadRight(8), 8)
                        Else
                            .DwbAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' The date and time are value types, so they go straight through numeric
                        ' conversions with no Nothing check.
                        .DwbAuditDate = QSSHPNET.VBDateToHPUnsignedNum(DwbAuditDate)
                        ' The time takes the same 8 and 0 arguments as the short layout's
                        ' VarToCOMP call.
                        .DwbAuditTime = QSSHPNET.VarToHPUnsignedNum(DwbAuditTime, 8, 0)

                    End With

                    ' This serializes the shared structure just filled above, so the text reflects
                    ' this call's values.
                    str = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Same steps as the wide branch, but written into the shared sHPInt at the
                    ' short widths.
                    With sHPInt
                        If DwbWrNo IsNot Nothing Then
                            .DwbWrNo = QSSHPNET.VBStrToHPStr(DwbWrNo.PadRight(8), 8)
                        Else
                            .DwbWrNo = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        If DwbSeqNo IsNot Nothing Then
                            .DwbSeqNo = QSSHPNET.VBStrToHPStr(DwbSeqNo.PadRight(4), 4)
                        Else
                            .DwbSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        If DwbData IsNot Nothing Then
                            ' The short layout holds only 256 characters of data and 4 of audit
                            ' id, half the widths used by the wide layout.
                            .DwbData = QSSHPNET.VBStrToHPStr(DwbData.PadRight(256), 256)
                        Else
                            ' A Nothing value becomes 256 spaces.
                            .DwbData = QSSHPNET.VBStrToHPStr(Space(256), 256)
                        End If

                        If DwbAuditId IsNot Nothing Then
                            .DwbAuditId = QSSHPNET.VBStrToHPStr(DwbAuditId.PadRight(4), 4)
                        Else
                            .DwbAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' The short layout stores date and time in 4-position COMP fields. The
                        ' wide layout uses 8-position unsigned numeric text instead.
                        .DwbAuditDate = QSSHPNET.VBDateToCOMP(DwbAuditDate)
                        .DwbAuditTime = QSSHPNET.VarToCOMP(DwbAuditTime, 8, 0)

                    End With

                    ' Serializes sHPInt, which gives 280 characters.
                    str = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End If

            Return str

        End Function


        ''' <summary>
        ''' Parses text produced by AsString back into a record. The token must match the one used
        ''' when writing, because each layout reads different widths at the same positions.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PYH_D_WARRANT_PCB
            Dim temp As String
            Dim i As PYH_D_WARRANT_PCB
            Try
                ' A new record is built and returned; Me is not changed, and the result's IsDirty
                ' is False.
                i = New PYH_D_WARRANT_PCB(Nothing)

                ' Same token rule as AsString and GetSize, so any token other than QDBI reads the
                ' short layout.
                temp = Trim(UCase(DataFormatString))

                If temp = "QDBI" Then
                    'convert string to hp string
                    sQDBIInt = sQDBIInt.FromString(str)

                    'convert hpstring to class
                    With i
                        ' New String turns each fixed-width Char array back into text of that
                        ' width before HPStrToVBStr converts it.
                        .DwbWrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwbWrNo))
                        .DwbSeqNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwbSeqNo))
                        .DwbData = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwbData))
                        .DwbAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DwbAuditId))
                        ' HPUnsignedNumToVBDate is the counterpart of the VBDateToHPUnsignedNum
                        ' call that AsString uses for this layout.
                        .DwbAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DwbAuditDate))
                        ' Any narrowing from the conversion result to the Integer field happens
                        ' implicitly under Option Strict Off.
                        .DwbAuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.DwbAuditTime), 0)
                    End With
                Else
                    'convert string to hp string
                    sHPInt = sHPInt.FromString(str)

                    'convert hpstring to class
                    With i
                        ' The same mapping, read from sHPInt, whose Char arrays hold the short
                        ' widths.
                        .DwbWrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwbWrNo))
                        .DwbSeqNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwbSeqNo))
                        .DwbData = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwbData))
                        .DwbAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.DwbAuditId))
                        ' COMPToVBDate and COMPToVar pair with the VBDateToCOMP and VarToCOMP
                        ' calls in the short branch of AsString.
                        .DwbAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.DwbAuditDate))
                        .DwbAuditTime = QSSHPNET.COMPToVar(New String(sHPInt.DwbAuditTime), 0)
                    End With
                End If

                ' PYH_D_WARRANT_PCB is a structure, so the caller receives a copy of i.
                Return i

            Catch ex As Exception
                ' Every failure is reported twice: first a modal message box, then an
                ' ApplicationException whose text carries the message and stack trace. The
                ' original exception is not attached as InnerException, so callers see only that
                ' text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function



        ''' <summary>
        ''' The obj argument is not used; the record serialized is always this instance.
        ''' </summary>
        Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The format token is passed through unchanged, so the same trimming and case rules
            ' apply.
            Return AsString(DataFormatString)
        End Function

        Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The new record is returned boxed as IMasterfileRetriever, and this instance is left
            ' unchanged.
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Holds the short record layout. Structures marshal sequentially by default, so the field
        ''' order below is the byte order of the record. Each ByValArray is stored inline at its
        ''' SizeConst length, one byte per Char.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DwbWrNo As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DwbSeqNo As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=256)> Friend DwbData As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DwbAuditId As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DwbAuditDate As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DwbAuditTime As Char()

            ''' <summary>
            ''' Serializes the current field values to text by marshaling them into unmanaged memory
            ''' and reading the bytes back, one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ss As Integer = Marshal.SizeOf(Me)
                    ' The upper bound is SizeOf minus one, so the array has exactly ss elements,
                    ' the number of bytes copied next.
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(ss)

                    Try
                        ' StructureToPtr converts each Char array to ANSI bytes in its inline
                        ' slot.
                        Marshal.StructureToPtr(Me, ptr, True)
                        ' The bytes must be copied out before FreeHGlobal below releases the buffer.
                        Marshal.Copy(ptr, b, 0, ss)
                    Finally
                        ' Finally frees the buffer even when marshaling or copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' The result has one character per byte, 280 for this layout.
                    Return ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim ss As Integer = Marshal.SizeOf(Me)

                    ' The ANSI buffer is read by position for the full marshaled size of HPStruct,
                    ' so the input must follow this layout's field order and widths: 8, 4, 256, 4,
                    ' 4 and 4, a total of 280 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ss)))
                    ' PtrToStructure builds a new HPStruct from the buffer and leaves Me
                    ' untouched, which is why FromString in PYH_D_WARRANT_PCB assigns the result
                    ' back to sHPInt.
                    Dim t As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)

                    ' PtrToStructure has already copied the fields into managed arrays, so the
                    ' unmanaged buffer can be released before returning.
                    Marshal.FreeHGlobal(ptr)

                    Return t

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim ss As Integer = Marshal.SizeOf(sHPInt)
                    ' A missing array yields a blank string as long as the marshaled layout.
                    ' Otherwise Chr maps each byte to one character, so the output has one
                    ' character per byte.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), ss)
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next b
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same UTF-16 conversion as StringToByteArray in the QDBIStruct of PYH_D_WARRANT_PCA,
            ''' giving two bytes per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Holds the wide record layout. Declaration order again fixes the byte order, and only
            ''' the data, audit id, date and time widths differ from HPStruct.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DwbWrNo As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> Friend DwbSeqNo As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=512)> Friend DwbData As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DwbAuditId As Char()
            ''' <summary>
            ''' Holds 8 characters of unsigned numeric date text from VBDateToHPUnsignedNum.
            ''' </summary>
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DwbAuditDate As Char()
            <MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> Friend DwbAuditTime As Char()

            ''' <summary>
            ''' Uses the same marshal-and-copy steps as HPStruct.AsString, producing 548 characters
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim ss As Integer = Marshal.SizeOf(Me)
                    Dim b(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(ss)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, b, 0, ss)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(b)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim ss As Integer = Marshal.SizeOf(Me)

                    ' Same positional read for the wide layout, whose widths are 8, 4, 512, 8, 8
                    ' and 8, a total of 548 characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(ss)))
                    ' Returns a new QDBIStruct, which FromString in PYH_D_WARRANT_PCB stores in
                    ' sQDBIInt before reading the fields.
                    Dim t As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)

                    Marshal.FreeHGlobal(ptr)

                    Return t

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>PYH_D_WARRANT_PCB.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure

End Class
