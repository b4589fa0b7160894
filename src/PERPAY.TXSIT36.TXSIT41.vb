' Moves fixed-width record text in and out of the HP and QDBI layouts nested in TXSIT36, and
' declares the TXSIT41 record with a GetSize lookup for its two layouts. For each layout, AsString
' marshals the structure into unmanaged memory, copies the bytes out and turns them into one
' character per byte through ByteArrayToString. FromString pads the text to the marshaled size,
' copies it out as ANSI and reads the structure back with PtrToStructure. Both directions depend
' on Marshal.SizeOf, so field order and SizeConst values fix each field's character position in
' the record. Every failure is shown in a message box and then rethrown as an ApplicationException
' whose text carries the original message and stack trace.
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure TXSIT36
        Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Builds the record text from the structure's marshaled bytes, so the returned string
            ''' has exactly Marshal.SizeOf(Me) characters, one per byte, in field declaration order.
            ''' </summary>
            Friend Function AsString() As String
                'THIS ROUTINE ACCEPTS A STRUCTURE CONTAINING ONLY PRIMITIVE DATA TYPES
                'AND RETURNS A STRING.  MODULE LEVEL SUBS AND FUNCTIONS ARE CALLED AND CONTAIN ANY REFERENCED ROUTINES
                Try
                    ' SizeOf(Me) boxes the structure and measures its unmanaged form; the same
                    ' size is used for the byte array, the unmanaged block and the copy, so all
                    ' three agree.
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' VB array bounds are inclusive, so an upper bound of size - 1 gives exactly
                    ' nSize elements.
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' AllocHGlobal memory is outside the garbage collector; the inner Finally
                    ' frees it even when StructureToPtr or Copy throws.
                    Dim bPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(nSize)
                    Try
                        ' StructureToPtr writes each field in its marshaled form at its sequential
                        ' offset, which is the byte order the record string will have.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, bPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(bPtr, byteArray, 0, nSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(bPtr)
                    End Try
                    ' Assigning to the function name sets the return value; the Catch below runs
                    ' instead if the conversion throws.
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below is raised only after the user closes
                    ' the dialog.
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure built from str; Me supplies only the size and the type to
            ''' read and is itself left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                'THIS STRUCTURE CAN BE POPULATED WITH A DATA STRING BY CALLING
                'CStructure.FromString("DATASTRING")
                ''THIS ROUTINE ACCEPTS A STRING AND RETURNS A STRUCTURE FILLED WITH THE DATA
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full structure size from this buffer, so a shorter
                    ' str is first padded with spaces to that many characters. StringToHGlobalAnsi
                    ' writes only the string's own characters and a terminator.
                    Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    Dim tmpobj As Object
                    ' PtrToStructure reads nSize bytes from the ANSI copy and fills the fields in
                    ' declaration order, so any characters of str past nSize are ignored.
                    tmpobj = System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType())
                    ' PtrToStructure returns a boxed value; DirectCast unboxes it into the
                    ' structure that is returned.
                    Dim returnValue As HPStruct = If(tmpobj Is Nothing, Nothing, DirectCast(tmpobj, HPStruct))
                    ' This runs only on the success path, after the structure has been copied out
                    ' of the unmanaged buffer.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    Return returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into one character, so the string length equals the array length; a
            ''' Nothing array instead yields a blank record of sHPInt's marshaled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'ROUTINE ACCEPTS A BYTE ARRAY AND RETURNS A STRUCTURE STRING
                Try
                    Dim nAry As Integer
                    nAry = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is a one-character string that converts to the Char argument,
                        ' so this repeats a single space nAry times.
                        Return New String(Space(1), nAry)
                    Else
                        Dim MyStringBuilder As New System.Text.StringBuilder()
                        For Each byteItem As Byte In byteArray
                            ' Chr maps each byte value 0 to 255 to a character through the current
                            ' ANSI code page, giving exactly one character per byte.
                            MyStringBuilder.Append(Chr(byteItem))
                        Next
                        Return MyStringBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 little-endian with two bytes per character, e.g. "AB" gives the
            ''' four bytes 65, 0, 66, 0; this is twice the length ByteArrayToString would map back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch turns
                ' into an ApplicationException.
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Every field is a fixed-length Char array whose SizeConst is its width, laid out in
        ''' declaration order. With one byte per Char, as the note below requires, the record is 394
        ''' characters: EffDate 0-7, AuditDate 8-15, AuditId 16-23, Comment 24-53, SupRate 54-57,
        ''' Whallow 58-65, Adjustment 66-73.
        ''' </summary>
        Private Structure QDBIStruct
            'NOTE ALL MASTERFILE STRUCTURES MUST BE DEFINED FOR chars a packing of 1
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36EffDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Txsit36Comment() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Txsit36SupRate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36Whallow() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36Adjustment() As Char

            ''' <summary>
            ''' Over_1 through Over_10 are 9 characters each and follow Adjustment, covering offsets
            ''' 74 to 163 in order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36Over_10() As Char

            ''' <summary>
            ''' NotOver_1 through NotOver_10 are also 9 characters each, covering offsets 164 to
            ''' 253.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend Txsit36NotOver_10() As Char

            ''' <summary>
            ''' TaxBase_1 through TaxBase_10 are 8 characters each, covering offsets 254 to 333.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend Txsit36TaxBase_10() As Char

            ''' <summary>
            ''' TaxPct_1 through TaxPct_10 are 6 characters each, covering offsets 334 to 393, the
            ''' last byte of the 394-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend Txsit36TaxPct_10() As Char

            ''' <summary>
            ''' Works the same way as the HP AsString; for this layout each field's characters
            ''' appear at the offsets listed on the fields above.
            ''' </summary>
            Friend Function AsString() As String
                'THIS ROUTINE ACCEPTS A STRUCTURE CONTAINING ONLY PRIMITIVE DATA TYPES
                'AND RETURNS A STRING.  MODULE LEVEL SUBS AND FUNCTIONS ARE CALLED AND CONTAIN ANY REFERENCED ROUTINES
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim bPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(nSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, bPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(bPtr, byteArray, 0, nSize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(bPtr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works the same way as the HP FromString. For example, "12345678" is padded with 386
            ''' spaces, its eight characters fill Txsit36EffDate, and every other field receives
            ''' spaces.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                'THIS STRUCTURE CAN BE POPULATED WITH A DATA STRING BY CALLING
                'CStructure.FromString("DATASTRING")
                ''THIS ROUTINE ACCEPTS A STRING AND RETURNS A STRUCTURE FILLED WITH THE DATA
                Try
                    Dim nSize As Integer = Marshal.SizeOf(Me)
                    ' Same rule as the HP layout: a shorter str is first padded with spaces
                    ' to the QDBI record length, because the whole structure size is read
                    ' from the ANSI copy.
                    Dim strPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(nSize)))
                    Dim tmpobj As Object
                    ' Reads the whole QDBI record length from the ANSI copy, so the padding above
                    ' must happen before this call.
                    tmpobj = System.Runtime.InteropServices.Marshal.PtrToStructure(strPtr, Me.GetType())
                    Dim returnValue As QDBIStruct = If(tmpobj Is Nothing, Nothing, DirectCast(tmpobj, QDBIStruct))
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(strPtr)
                    Return returnValue
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns one character per byte; a blank result takes its length from sQDBIInt's
            ''' marshaled size, not from the caller's array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                'ROUTINE ACCEPTS A BYTE ARRAY AND RETURNS A STRUCTURE STRING
                Try
                    Dim nAry As Integer
                    nAry = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), nAry)
                    Else
                        Dim MyStringBuilder As New System.Text.StringBuilder()
                        For Each byteItem As Byte In byteArray
                            MyStringBuilder.Append(Chr(byteItem))
                        Next
                        Return MyStringBuilder.ToString()
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Two bytes per character here, so its output cannot be passed to ByteArrayToString to
            ''' get the same text back.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>" & "PERPAY" & " and structure>" & "TXSIT36" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure TXSIT41
        Implements IMasterfileRetriever
        ' MASTER FILE:PERPAY.DBD VERSION 12
        ' LRECL:362; APPROX NO OF RECORDS:4
        '**********************************
        ' STATE INCOME TAX REFERENCE
        '**********************************
        Public Tag As Object 'USED TO ASSOCIATE ANY CALLER DEFINED VARIABLES
        ''' <summary>
        ''' Only the String constructor creates this dictionary; a TXSIT41 made with the default
        ''' constructor leaves it Nothing.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Txsit41EffDate As Date
        Public Txsit41AuditDate As Date
        Public Txsit41AuditId As String
        Public Txsit41Comment As String
        Public Txsit41SupRate As Double
        Public Txsit41Whallow As Double
        Public Txsit41FedDedMax As Double
        ''' <summary>
        ''' ArraySize(29) matches the constructor's upper bound of 29, so each of the five arrays
        ''' holds 30 elements, indexed 0 to 29.
        ''' </summary>
        <ArraySize(29)> Public Txsit41MStat() As String
        <ArraySize(29)> Public Txsit41Over() As Double
        <ArraySize(29)> Public Txsit41NotOver() As Double
        <ArraySize(29)> Public Txsit41TaxBase() As Double
        <ArraySize(29)> Public Txsit41TaxPct() As Double
        ''' <summary>
        ''' These shared default instances are only passed to Marshal.SizeOf in this code, so their
        ''' field contents never matter.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' VB structures cannot declare a parameterless instance constructor, so this one takes a
        ''' String that it never reads. It is the only path that allocates Tag, ExtraData and the
        ''' arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' Upper bound 29 gives 30 elements, and the other four arrays below get the same
            ' length.
            Txsit41MStat = New String(29) {}
            Txsit41Over = New Double(29) {}
            Txsit41NotOver = New Double(29) {}
            Txsit41TaxBase = New Double(29) {}
            Txsit41TaxPct = New Double(29) {}
        End Sub
        ''' <summary>
        ''' The value is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects the QDBI
        ''' layout. Any other value, including an empty string or Nothing, returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            Dim Value As Integer
            ' Only the exact normalized text matches, so "QDBI2" or "Q DBI" fall through to the HP
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' The QDBI size is the sum of its field widths when each Char marshals as one
                    ' byte.
                    Value = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "TXSIT41" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>" & "PERPAY" & " and structure>" & "TXSIT41" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Value = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The error text for the HP branch names GetSizeMPE, which is the string to
                    ' look for when this branch fails.
                    MsgBox("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "TXSIT41" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>" & "PERPAY" & " and structure>" & "TXSIT41" & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Callers get a size in bytes, which AsString and FromString also use as the record
            ' length in characters.
            Return Value
        End Function

    End Structure


End Class
