' Converts records between typed field values and fixed-width ANSI text by laying a sequential
' structure over an unmanaged buffer. For ISSUE_MASTER, AsString writes the five numeric fields
' into the shared HPStruct record, marshals it to unmanaged memory and reads the bytes back one
' character per byte. FromString runs the reverse path: it pads the text, marshals it into
' HPStruct and turns each character slice back into a number on a fresh ISSUE_MASTER. The format
' argument is trimmed and upper-cased; "QDBI" selects the QDBIStruct layout, and any other text
' selects the HP layout. The QDBI layout gives sizes, but ISSUE_MASTER's conversions throw for it.
' The shared records are scratch state reused by every call on the type, so each conversion
' overwrites what the previous one left there.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

#End Region

Partial Public Class STRSYS
#Region "Structures and Enums"

    ''' <summary>
    ''' Holds one issue master record as five integers plus caller-owned Tag and ExtraData, and
    ''' implements the masterfile retriever interface by passing the work to AsString and
    ''' FromString. As a value type it is copied on assignment and boxed as a copy when cast to the
    ''' interface, so changes made through a copy do not reach the original.
    ''' </summary>
    Public Structure ISSUE_MASTER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Variables/Data Members"
        ''' <summary>
        ''' Tag and ExtraData are created only by the String constructor; a default-initialised
        ''' ISSUE_MASTER leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#End Region

#Region "Support Structures"
        ''' <summary>
        ''' The HP record uses sequential layout with an ANSI charset, so each Char marshals as one
        ''' byte and the fields sit end to end in declared order. That gives 2+2+2+6+4 = 16 bytes,
        ''' with DiNo at offset 0, WhNo at 2, YrNo at 4, IsNo at 6 and LineNo at 12.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, charset:=CharSet.Ansi)>
        Private Structure HPStruct
            ''' <summary>
            ''' Each SizeConst fixes the inline width of its field. Changing one changes the size
            ''' GetSize reports and shifts every later field's offset, so text written with the old
            ''' widths would be sliced differently when read back.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend WhNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend IsNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend LineNo() As Char

            ''' <summary>
            ''' Returns the record's raw bytes as a string of Marshal.SizeOf characters. The
            ''' structure is copied into a fresh unmanaged block, and those bytes are copied into a
            ''' managed array. The block is released in Finally even when a copy step throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BArray() As Byte
                    Dim MySize As Integer
                    Dim bufferPtr As IntPtr
                    MySize = Marshal.SizeOf(Me)
                    BArray = New [Byte](Marshal.SizeOf(Me) - 1) {}
                    bufferPtr = Marshal.AllocHGlobal(MySize)
                    Try
                        ' Writes the fields into the block in layout order, each Char becoming a
                        ' single ANSI byte.
                        Marshal.StructureToPtr(Me, bufferPtr, True)
                        Marshal.Copy(bufferPtr, BArray, 0, MySize)
                    Finally
                        Marshal.FreeHGlobal(bufferPtr)
                    End Try
                    ' ByteArrayToString maps each byte to one character, so a 16-byte HP record
                    ' becomes a 16-character string.
                    Return ByteArrayToString(BArray)
                Catch e As Exception
                    ' Each failure in this file is shown in a message box first and then rethrown
                    ' as an ApplicationException. Its text carries the original message and stack
                    ' trace, but the original exception object is not attached.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new HPStruct from text and returns it; the instance it is called on
            ''' supplies only its size and type, so callers must assign the result. Example:
            ''' "0102030000010001" yields DiNo "01", WhNo "02", YrNo "03", IsNo "000001" and LineNo
            ''' "0001".
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim result As New HPStruct

                    Dim MySize As Integer
                    MySize = Marshal.SizeOf(Me)
                    ' Shorter input is first padded with spaces to the record size (16 for this
                    ' structure), because PtrToStructure reads the full record from this buffer.
                    ' Characters past the record are ignored.
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MySize)))
                    Dim tHolder As Object
                    ' Reads a copy of the record straight from the ANSI buffer, so the structure's
                    ' field widths, not anything in the text, decide where each field starts.
                    tHolder = Marshal.PtrToStructure(strPtr, Me.GetType)
                    ' A Nothing str reaches StringToHGlobalAnsi unpadded. Whenever the read gives
                    ' back Nothing, a default HPStruct is returned instead of attempting the cast.
                    If tHolder Is Nothing Then
                        result = New HPStruct
                    Else
                        result = DirectCast(tHolder, HPStruct)
                    End If
                    ' The buffer is released only after the read, because PtrToStructure copies
                    ' the record out of it.
                    Marshal.FreeHGlobal(strPtr)

                    Return result
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps bytes to characters one by one with Chr, so the string has exactly as many
            ''' characters as there are bytes. Bytes above 127 go through Chr's code-page mapping
            ''' rather than keeping their raw values.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim MySize As Integer
                    ' The shared HP record is read here only to learn the record size for the
                    ' Nothing case.
                    Dim Temp As HPStruct = sHPInt
                    MySize = Marshal.SizeOf(Temp)
                    If byteArray Is Nothing Then
                        ' A Nothing array gives a string of MySize spaces, which is 16 for the HP
                        ' layout.
                        Return New String(CType(Space(1), Char), MySize)
                    Else
                        Dim buff As New StringBuilder()
                        For Each b As Byte In byteArray
                            buff.Append(Chr(b))
                        Next
                        Return buff.ToString
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns UTF-16 bytes, two per character, unlike the one-byte-per-character ANSI path
            ''' that AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

        End Structure 'END OF HP Struct

        ''' <summary>
        ''' The QDBI layout has a single String field and no fixed character widths, so its size is
        ''' whatever Marshal.SizeOf reports for that one field.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)>
        Private Structure QDBIStruct

            Private Dummy As String
            ''' <summary>
            ''' Follows the same marshal, copy and free sequence as HPStruct.AsString, over the QDBI
            ''' layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BArray() As [Byte]
                    Dim MySize As Integer
                    Dim bufferPtr As IntPtr
                    MySize = Marshal.SizeOf(Me)
                    BArray = New [Byte](Marshal.SizeOf(Me) - 1) {}
                    bufferPtr = Marshal.AllocHGlobal(MySize)
                    Try
                        Marshal.StructureToPtr(Me, bufferPtr, True)
                        Marshal.Copy(bufferPtr, BArray, 0, MySize)
                    Finally
                        Marshal.FreeHGlobal(bufferPtr)
                    End Try
                    Return ByteArrayToString(BArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Mirrors HPStruct.FromString for the QDBI layout. Input is padded to the QDBI size
            ''' and read back with PtrToStructure, and a default structure is returned when the read
            ''' gives Nothing.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim result As New QDBIStruct
                    Dim MySize As Integer
                    MySize = Marshal.SizeOf(Me)
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MySize)))
                    Dim tHolder As Object
                    tHolder = Marshal.PtrToStructure(strPtr, Me.GetType)
                    If tHolder Is Nothing Then
                        result = New QDBIStruct
                    Else
                        result = DirectCast(tHolder, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(strPtr)
                    Return result
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Uses the same byte-to-character mapping as the HP version; in the Nothing case, the
            ''' number of spaces is the size Marshal reports for the shared QDBI record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim MySize As Integer
                    Dim Temp As QDBIStruct = sQDBIInt
                    MySize = Marshal.SizeOf(Temp)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), MySize)
                    Else

                        Dim buff As New StringBuilder()
                        For Each b As Byte In byteArray
                            buff.Append(Chr(b))
                        Next
                        Return buff.ToString
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

        End Structure 'END OF QDBI safe Struct

#End Region

#Region "Class Instance Variables"
        ''' <summary>
        ''' No method shown here sets IsDirty; records built by FromString start with it False.
        ''' </summary>
        Public IsDirty As Boolean
        ''' <summary>
        ''' The five numbers map one to one onto the HP record fields of the same names, which have
        ''' widths 2, 2, 2, 6 and 4.
        ''' </summary>
        Public DiNo As Integer
        Public WhNo As Integer
        Public YrNo As Integer
        Public IsNo As Integer
        Public LineNo As Integer
#End Region

#Region "Class Shared Variables"
        ''' <summary>
        ''' Shared scratch records. AsString fills sHPInt before marshaling it, and FromString
        ''' replaces it with each parsed record, so after a successful call it holds the last record
        ''' converted through any ISSUE_MASTER. sQDBIInt is only read, for sizes.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#End Region

#Region "Class Constructors/Destructors"
        ''' <summary>
        ''' The parameter is never read. VB structures cannot declare a parameterless constructor,
        ''' and this overload is the one that creates Tag and ExtraData; FromString calls it with
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

#Region "Shared Methods"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in AsString and FromString, the name is trimmed and upper-cased first, so
            ' "qdbi" or " QDBI" also matches. Any other text gets the HP record size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' For the HP layout this is 16, the sum of the five field widths.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function 'GetSize().
#End Region

#Region "Instance Methods"
        ''' <summary>
        ''' Only the HP layout is produced. The QDBI check throws outside the Try, so that exception
        ''' reaches the caller directly with no message box, unlike the same check in FromString.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim UcsString As String
            UcsString = Trim(UCase(DataFormatString))
            If UcsString = "QDBI" Then
                Throw New System.ApplicationException("This Data format " + DataFormatString + " is not yet supported")
            Else
                Try
                    ' With on the shared field edits sHPInt in place rather than a copy. The
                    ' widths passed, 2, 2, 2, 6 and 4, match the SizeConst values of the target
                    ' fields.
                    With sHPInt
                        .DiNo = VarToHPUnsignedNum(DiNo, 2, 0)
                        .WhNo = VarToHPUnsignedNum(WhNo, 2, 0)
                        .YrNo = VarToHPUnsignedNum(YrNo, 2, 0)
                        .IsNo = VarToHPUnsignedNum(IsNo, 6, 0)
                        .LineNo = VarToHPUnsignedNum(LineNo, 4, 0)
                    End With
                    ' Marshals the freshly filled shared record, so the returned text reflects
                    ' this instance's five numbers.
                    Return sHPInt.AsString
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function 'AsString()

        ''' <summary>
        ''' Parses text into a new ISSUE_MASTER and returns it. The instance it is called on is left
        ''' unchanged, though the shared sHPInt now holds the parsed record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ISSUE_MASTER
            Try
                Dim MyItem As New ISSUE_MASTER(Nothing)
                Dim Ucs As String
                Ucs = Trim(UCase(DataFormatString))
                ' This throw is inside the Try. The caller therefore sees a message box and then a
                ' second ApplicationException whose text wraps this one's.
                If Ucs = "QDBI" Then
                    Throw New System.ApplicationException("This Data format " + DataFormatString + " is not yet supported")
                End If
                ' HPStruct.FromString space-pads text shorter than 16 characters, so missing
                ' trailing fields are read as spaces.
                sHPInt = sHPInt.FromString(str)
                With MyItem
                    ' Each fixed-width char slice becomes a String and is converted back by
                    ' HPUnsignedNumToVar, with the same 0 argument AsString passes when writing.
                    .DiNo = HPUnsignedNumToVar(New String(sHPInt.DiNo), 0)
                    .WhNo = HPUnsignedNumToVar(New String(sHPInt.WhNo), 0)
                    .YrNo = HPUnsignedNumToVar(New String(sHPInt.YrNo), 0)
                    .IsNo = HPUnsignedNumToVar(New String(sHPInt.IsNo), 0)
                    .LineNo = HPUnsignedNumToVar(New String(sHPInt.LineNo), 0)
                End With
                ' The returned value is a fresh copy carrying new Tag and ExtraData objects, not
                ' this instance's.
                Return MyItem
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                               + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>STRSYS and structure>ISSUE_MASTER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
            End Try
        End Function 'FromString()

        ''' <summary>
        ''' Serializes this instance through AsString. The obj argument is not read, so the result
        ''' depends only on the instance the call is made on.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a newly parsed record boxed as the interface; the boxed copy is independent of
        ''' this instance.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return DirectCast(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
#End Region

    End Structure 'END OF ISSUE_MASTER

    Partial Public Structure ISSUE_ITEM
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Support Structures"
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Uses the same marshal, copy and free sequence as the ISSUE_MASTER QDBI version,
            ''' sized by Marshal.SizeOf of this structure; the error text names ISSUE_ITEM.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim BArray() As [Byte]
                    Dim MySize As Integer
                    Dim bufferPtr As IntPtr
                    MySize = Marshal.SizeOf(Me)
                    BArray = New [Byte](Marshal.SizeOf(Me) - 1) {}
                    bufferPtr = Marshal.AllocHGlobal(MySize)
                    Try
                        Marshal.StructureToPtr(Me, bufferPtr, True)
                        Marshal.Copy(bufferPtr, BArray, 0, MySize)
                    Finally
                        Marshal.FreeHGlobal(bufferPtr)
                    End Try
                    Return ByteArrayToString(BArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Pads the text to the record size and reads the structure back from an ANSI copy.
            ''' When the read gives Nothing, it returns a default instance instead. The instance it
            ''' is called on is not changed, so callers must use the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim result As New QDBIStruct
                    Dim MySize As Integer
                    MySize = Marshal.SizeOf(Me)
                    Dim strPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(MySize)))
                    Dim tHolder As Object
                    tHolder = Marshal.PtrToStructure(strPtr, Me.GetType)
                    If tHolder Is Nothing Then
                        result = New QDBIStruct
                    Else
                        result = DirectCast(tHolder, QDBIStruct)
                    End If
                    Marshal.FreeHGlobal(strPtr)
                    Return result
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' Bytes become characters one for one. For a Nothing array, the size of the shared
            ''' sQDBIInt sets how many spaces come back.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    Dim MySize As Integer
                    Dim Temp As QDBIStruct = sQDBIInt
                    MySize = Marshal.SizeOf(Temp)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), MySize)
                    Else

                        Dim buff As New StringBuilder()
                        For Each b As Byte In byteArray
                            buff.Append(Chr(b))
                        Next
                        Return buff.ToString
                    End If

                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try


            End Function

            ''' <summary>
            ''' Produces UTF-16 bytes, two per character, not the single ANSI bytes used by the
            ''' marshaling methods.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)

                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>ISSUE_ITEM.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End Function

        End Structure 'END OF QDBI safe Struct

#End Region

    End Structure 'END OF ISSUE_ITEM

    Partial Public Structure ODOMETER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Variables/Data Members"
        ''' <summary>
        ''' As in ISSUE_MASTER, Tag and ExtraData are created only by the String constructor.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
#End Region

#Region "Class Instance Variables"
        Public IsDirty As Boolean
        ''' <summary>
        ''' Unlike ISSUE_MASTER, the ODOMETER values are kept as strings rather than integers.
        ''' </summary>
        Public DiNo As String
        Public YrNo As String
        Public Kind As String
        Public NextNo As String
#End Region

#Region "Class Shared Variables"
        ''' <summary>
        ''' Shared records that GetSize reads to report the size of each layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct
#End Region

#Region "Class Constructors/Destructors"
        ''' <summary>
        ''' The parameter is never read; calling this overload is what gives Tag and ExtraData their
        ''' initial objects.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region

#Region "Shared Methods"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This is the same trimmed, upper-cased test as ISSUE_MASTER.GetSize. Anything
            ' other than "QDBI" after that gets the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>ODOMETER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>ODOMETER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Reports Marshal.SizeOf of ODOMETER's HP record.
                    Return Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>ODOMETER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>ODOMETER.  message>" _
                                  + e.Message.ToString + "<stacktrace>" + e.StackTrace.ToString)
                End Try
            End If
        End Function 'GetSize()
#End Region

    End Structure 'END OF ODOMETER

#End Region
End Class 'End of STRSYS
