' Converts fixed-width text records to and from PO_REQ_DESC values in one of two layouts, an
' 88-character HP layout and a 103-character QDBI layout, chosen by a format name. Each layout is
' a private structure of Char arrays marshalled as one-byte ANSI fields. Its FromString copies a
' padded ANSI string into unmanaged memory and reads it back as the structure, and its AsString
' copies the structure out again one character per byte. The public FromString parses into a
' shared scratch instance, then converts each field through QSSHPNET helpers into a new
' PO_REQ_DESC. The shared sHPInt and sQDBIInt instances are overwritten by every parse and are
' also measured by GetSize.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


    Partial Public Structure PO_REQ_DESC
        Implements IMasterfileRetriever

        ''' <summary>
        ''' HP record layout. The widths 2+2+6+4+60+2+4+4+4 add up to 88 bytes, and the field order
        ''' here is the byte order in the record, so reordering or resizing a field shifts every
        ''' field after it. For example, Desc is characters 15 to 74.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Seq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char

            ''' <summary>
            ''' Produces the record text by marshalling the structure into a temporary unmanaged
            ''' buffer and mapping each byte back to one character, so the result is always
            ''' Marshal.SizeOf characters long.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        ' Each Char array is written as one byte per element into the fixed slot
                        ' its SizeConst reserves.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ByteArray, 0, Size)
                    Finally
                        ' The Finally frees the buffer even when StructureToPtr or Copy fails,
                        ' before the outer Catch reports it.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return (ByteArrayToString(ByteArray))
                Catch e As Exception
                    ' Errors are shown in a dialog and then raised again as an
                    ' ApplicationException. Only the text and stack trace of the first error go
                    ' into its message, so callers must catch ApplicationException rather than the
                    ' first exception's type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


            ''' <summary>
            ''' A shorter str is first padded with spaces to one full record (88 characters
            ''' here). PtrToStructure reads Marshal.SizeOf bytes from the ANSI copy, whatever
            ''' the string's own length.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    'Create buffer to store string
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    ' Nothing is passed through without padding. A string longer than the record
                    ' is copied in full, but only the first Size bytes are read into the
                    ' structure.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Size)))

                    'Return marshalled data structure from pointer
                    Dim q = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)

                    ' PtrToStructure has already copied the bytes into new managed arrays, so the
                    ' unmanaged copy can be freed before returning.
                    Marshal.FreeHGlobal(ptr)

                    Return (q)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is used only for the Nothing case: with sHPInt it is 88, so a
                    ' missing array yields 88 spaces.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        'Return string of the same length as value was going after Marshalling
                        Return (New String(Space(1), size))
                    End If

                    'Return string of correct length
                    Dim oSB As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps each byte to one character, using the current code page above
                        ' 127, so the string length equals the byte count.
                        oSB.Append(Chr(b))
                    Next
                    Return (oSB.ToString)
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives two bytes per character, so an 88-character record
                    ' becomes 176 bytes, not the marshalled layout.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function


        End Structure

        ''' <summary>
        ''' QDBI record layout. The widths 3+4+6+4+60+2+8+8+8 add up to 103 bytes. RefDist and
        ''' RefYear are wider than in the HP layout, and the three audit fields are 8 characters
        ''' each instead of 4. Desc is characters 18 to 77.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Seq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char

            ''' <summary>
            ''' Same steps as the HP AsString, giving a 103-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim Size As Integer = Marshal.SizeOf(Me)
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(Size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, ByteArray, 0, Size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return (ByteArrayToString(ByteArray))
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter str is first padded with spaces to 103 characters, the QDBI record
            ''' size, for the same reason as the HP FromString.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'Create buffer to store string
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' The padding ensures the unmanaged ANSI copy holds at least the 103 bytes
                    ' that PtrToStructure reads.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    'Return marshalled data structure from pointer
                    Dim q = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return (q)
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' Measured on sQDBIInt, so a Nothing array yields 103 spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        'Return string of the same length as value was going after Marshalling
                        Return (New String(Space(1), size))
                    End If

                    'Return string of correct length
                    Dim oSB As New StringBuilder
                    For Each b As Byte In byteArray
                        oSB.Append(Chr(b))
                    Next
                    Return (oSB.ToString)
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UTF-16 output, two bytes per character, as in the HP version.
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Builds a new PO_REQ_DESC from one record. The format name picks which layout slices the
        ''' string, and each raw field is then decoded by a QSSHPNET helper into its value.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As PO_REQ_DESC
            Try
                Dim retValue As New PO_REQ_DESC(Nothing)
                ' Trimming and upper-casing lets " qdbi " select the QDBI branch. Any other value,
                ' including an unknown name, falls through to the HP layout.
                Dim FormatString As String = Trim(UCase(DataFormatString))

                If FormatString = "QDBI" Then
                    ' The parsed record replaces the shared sQDBIInt, so it holds the last QDBI
                    ' record parsed until the next call.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retValue
                        ' RefDist is three characters in this layout. It is reduced to two through
                        ' DeflateString with "0" and True, so that it matches the two-character HP
                        ' field.
                        .RefDist = QSSHPNET.DeflateString(New String(sQDBIInt.RefDist), 2, "0", True)
                        ' The four-character QDBI year goes through QDBIYearToVBStr with "XX" as
                        ' its second argument, while the HP branch reads its two-character year as
                        ' plain text.
                        .RefYear = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.RefYear), "XX")
                        .PrNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PrNo))
                        .LineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.LineNo))
                        .Desc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Desc))
                        .Seq = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Seq))
                        ' QDBI audit date and time are 8-character fields read with the
                        ' HPUnsignedNum helpers. The HP branch reads 4-character fields with the
                        ' COMP helpers instead.
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    End With
                Else
                    ' The HP branch overwrites the shared sHPInt in the same way as the QDBI
                    ' branch.
                    sHPInt = sHPInt.FromString(str)
                    With retValue
                        .RefDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefDist))
                        .RefYear = QSSHPNET.HPStrToVBStr(New String(sHPInt.RefYear))
                        .PrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PrNo))
                        .LineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.LineNo))
                        .Desc = QSSHPNET.HPStrToVBStr(New String(sHPInt.Desc))
                        .Seq = QSSHPNET.HPStrToVBStr(New String(sHPInt.Seq))
                        ' Audit date and time are 4 characters here, decoded by COMPToVBDate and
                        ' COMPToVar, each time call given 0 as its second argument.
                        .AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        .AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                    End With
                End If

                ' Fields that neither branch sets keep the values given by the constructor called
                ' with Nothing.
                Return retValue
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Serialises this value with AsString(DataFormatString), so the format name decides the
        ''' layout exactly as in FromString.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str into a new PO_REQ_DESC and returns it as IMasterfileRetriever. The value this
        ''' is called on is not changed.
        ''' </summary>
        Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


    End Structure

    Partial Public Structure PO_REQ_EXTENSION
        Implements IMasterfileRetriever


        'Tag and ExtraData are used to store in memory information about the tagtable (ExtraData typically represents parent/child data)
        Dim Tag As Object
        ''' <summary>
        ''' Holds parent/child data keyed by name. It is created only by the constructor below, so a
        ''' default-initialised value has it as Nothing.
        ''' </summary>
        Dim ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Stays False unless other code sets it. Nothing in this structure changes it.
        ''' </summary>
        Dim IsDirty As Boolean

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless constructor, so this one takes
        ''' an argument. Calling it is what allocates Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        'the tagtable7 members
        Dim ReqxRefDist As String
        ''' <summary>
        ''' Dim members of a structure are Public, so every Reqx field is reachable from outside
        ''' without accessors.
        ''' </summary>
        Dim ReqxRefYear As String
        Dim ReqxNo As String
        Dim ReqxRefDiNo As String
        Dim ReqxRefYrNo As String
        Dim ReqxNo2 As String
        Dim ReqxType As String
        Dim ReqxAuditId As String
        Dim ReqxAuditDate As Date
        Dim ReqxAuditTime As Integer
        Dim ReqxData As String

        ''' <summary>
        ''' One instance of each layout is shared by all values. They serve as scratch targets for
        ''' parsing and as the measure for GetSize.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct


        ''' <summary>
        ''' As in PO_REQ_DESC.FromString, the format name is trimmed and upper-cased here. So
        ''' "qdbi" also returns the QDBI size, and every other value returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Marshal.SizeOf on sQDBIInt returns 103 and on sHPInt returns 88. Callers can use
            ' these values to cut a stream of records into single records.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            Else
                Try
                    Return (Marshal.SizeOf(sHPInt))
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_EXTENSION.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
