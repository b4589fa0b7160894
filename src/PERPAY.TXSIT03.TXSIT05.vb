' Converts records of dates, an ID, a comment, a size and ten rates between fixed-width text and
' managed structures. There are two text layouts, HPStruct and QDBIStruct, and a format name picks
' between them: "QDBI" in any case, with or without surrounding spaces, picks QDBIStruct, and any
' other name picks HPStruct. Text goes into a layout's FromString, which pads it and marshals it
' onto char-array fields. TXSIT03.FromString then decodes each of those fields with the helper
' functions into a new TXSIT03. Each layout's AsString goes the other way, with one character per
' marshalled byte. TXSIT05 holds a second record with five thirty-entry arrays and reports layout
' sizes from its shared template instances.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

#Region "Structures"

    Partial Public Structure TXSIT03
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Fields are marshalled as inline char arrays in declaration order, with no separators
        ''' between them: dates and ID of 4, a comment of 30, a size of 2 and ten rates of 4.
        ''' Changing a SizeConst or the field order moves every later field and changes
        ''' Marshal.SizeOf, and AsString, FromString and GetSize all depend on that size.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03EffDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txsit03Comment() As Char

            ''' <summary>
            ''' This two-character size field is decoded with COMPToVar using a second argument of
            ''' 0. The rates below use 6.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Txsit03RtSize() As Char

            ''' <summary>
            ''' Rate_1 to Rate_10 are copied in FromString to Txsit03Rate(0) to Txsit03Rate(9), so
            ''' Rate_n lands at index n-1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Txsit03Rate_10() As Char


            ''' <summary>
            ''' Marshals this record into an unmanaged block of exactly Marshal.SizeOf bytes and
            ''' copies the block back into a byte array. That array becomes text with one character
            ''' per byte, so the result is 84 characters long and each field keeps its offset. The
            ''' inner Finally frees the block even when marshalling or copying throws.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim factory As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(factory)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, factory)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' Each error is shown in a message box first and then rethrown as
                    ' ApplicationException, with the original message and stack trace in its text,
                    ' so the caller still sees the failure. Every method in this file handles
                    ' errors this way.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Me is used only for its type and size, so the instance this is called on is not
            ''' filled. The caller must keep the returned HPStruct, as TXSIT03.FromString does by
            ''' assigning it to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim factory As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(factory)))
                    ' PtrToStructure reads Marshal.SizeOf bytes from the start of the ANSI copy,
                    ' so a shorter str was padded with spaces to a full record: 84 characters
                    ' for this layout. Characters past that are ignored.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim hpint As HPStruct = CType(obj, HPStruct)
                    ' PtrToStructure has already copied the bytes into new managed char arrays at
                    ' this point, so freeing the ANSI copy leaves the returned record intact.
                    Marshal.FreeHGlobal(ptr)
                    Return hpint
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts each byte to one character with Chr, so the text is as long as the array.
            ''' For a Nothing array it returns a blank record of Marshal.SizeOf(sHPInt) spaces
            ''' instead, so callers still get a full-width string. Because this Shared method reads
            ''' sHPInt, that field must be a Shared member.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim count As Integer = Marshal.SizeOf(sHPInt)


                    If byteArray Is Nothing Then
                        Return New String(Space(1), count)
                    End If

                    Dim returnString As StringBuilder = New StringBuilder
                    For Each CurrentByte As Byte In byteArray
                        returnString.Append(Chr(CurrentByte))
                    Next

                    Return returnString.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character. Its output is therefore twice as
            ''' long as the text and does not undo ByteArrayToString, which uses one byte per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Has the same fields in the same order as HPStruct. Every field is wider except the
        ''' 30-character comment, so offsets differ from the HP layout starting with the second
        ''' field.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsit03EffDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsit03AuditDate() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend Txsit03AuditId() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend Txsit03Comment() As Char

            ''' <summary>
            ''' This five-character size is read as signed by QDBISignedNumToVar. The dates and
            ''' rates in this layout go through unsigned helpers.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=5)>
            Friend Txsit03RtSize() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_1() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_2() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_3() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_4() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_5() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_6() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_7() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_8() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_9() As Char

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend Txsit03Rate_10() As Char


            ''' <summary>
            ''' Works the same way as HPStruct.AsString but produces 119 characters, one per byte of
            ''' this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim factory As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(factory)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, factory)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Follows the same contract as HPStruct.FromString: the calling instance is unchanged,
            ''' and the result is stored in sQDBIInt by TXSIT03.FromString.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim factory As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(factory)))
                    ' The QDBI record is 8+8+8+30+5 plus ten rates of 6, so a shorter str was
                    ' padded with spaces to 119 characters. Characters past that are ignored.
                    Dim obj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim hpint As QDBIStruct = CType(obj, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hpint
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works as in HPStruct, except that a Nothing array gives a blank record sized from
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim count As Integer = Marshal.SizeOf(sQDBIInt)


                    If byteArray Is Nothing Then
                        Return New String(Space(1), count)
                    End If

                    Dim returnString As StringBuilder = New StringBuilder
                    For Each CurrentByte As Byte In byteArray
                        returnString.Append(Chr(CurrentByte))
                    Next

                    Return returnString.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' Builds a new TXSIT03 from one record of text. The format name is trimmed and
        ''' upper-cased, so "qdbi " selects the QDBI layout. Any other value, including an empty
        ''' name, uses the HP layout. The decoded layout is also left in the shared sQDBIInt or
        ''' sHPInt, where it stays until the next call in that format.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSIT03
            Try
                ' Txsit03Rate must already hold at least ten elements when the assignments below
                ' run, or they throw. The catch then turns that into ApplicationException.
                Dim txsit03int As TXSIT03 = New TXSIT03(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' Even in the QDBI branch, the dates and the ID go through the HP helpers.
                        ' Only the size field uses the QDBI signed reader.
                        txsit03int.Txsit03EffDate = HPUnsignedNumToVBDate(sQDBIInt.Txsit03EffDate)
                        txsit03int.Txsit03AuditDate = HPUnsignedNumToVBDate(sQDBIInt.Txsit03AuditDate)
                        txsit03int.Txsit03AuditId = HPStrToVBStr(sQDBIInt.Txsit03AuditId)
                        txsit03int.Txsit03Comment = HPStrToVBStr(sQDBIInt.Txsit03Comment)
                        ' Convert.ToInt32 throws OverflowException for a value outside Integer
                        ' range, and the catch below wraps that exception.
                        txsit03int.Txsit03RtSize = Convert.ToInt32(QDBISignedNumToVar(sQDBIInt.Txsit03RtSize, 0))
                        ' All ten rates use the same helper with a second argument of 6. Changing
                        ' that argument for one index makes it decode differently from the other
                        ' nine.
                        txsit03int.Txsit03Rate(0) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_1, 6)
                        txsit03int.Txsit03Rate(1) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_2, 6)
                        txsit03int.Txsit03Rate(2) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_3, 6)
                        txsit03int.Txsit03Rate(3) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_4, 6)
                        txsit03int.Txsit03Rate(4) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_5, 6)
                        txsit03int.Txsit03Rate(5) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_6, 6)
                        txsit03int.Txsit03Rate(6) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_7, 6)
                        txsit03int.Txsit03Rate(7) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_8, 6)
                        txsit03int.Txsit03Rate(8) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_9, 6)
                        txsit03int.Txsit03Rate(9) = HPUnsignedNumToVar(sQDBIInt.Txsit03Rate_10, 6)
                    Case Else

                        ' Used for every format name other than QDBI. The 84-character record is
                        ' decoded with the COMP helpers.
                        sHPInt = sHPInt.FromString(str)
                        txsit03int.Txsit03EffDate = COMPToVBDate(sHPInt.Txsit03EffDate)
                        txsit03int.Txsit03AuditDate = COMPToVBDate(sHPInt.Txsit03AuditDate)
                        txsit03int.Txsit03AuditId = HPStrToVBStr(sHPInt.Txsit03AuditId)
                        txsit03int.Txsit03Comment = HPStrToVBStr(sHPInt.Txsit03Comment)
                        ' CInt rounds a fractional result to the nearest even integer and throws
                        ' on overflow, the same as the QDBI path's conversion.
                        txsit03int.Txsit03RtSize = CInt(COMPToVar(sHPInt.Txsit03RtSize, 0))
                        txsit03int.Txsit03Rate(0) = COMPToVar(sHPInt.Txsit03Rate_1, 6)
                        txsit03int.Txsit03Rate(1) = COMPToVar(sHPInt.Txsit03Rate_2, 6)
                        txsit03int.Txsit03Rate(2) = COMPToVar(sHPInt.Txsit03Rate_3, 6)
                        txsit03int.Txsit03Rate(3) = COMPToVar(sHPInt.Txsit03Rate_4, 6)
                        txsit03int.Txsit03Rate(4) = COMPToVar(sHPInt.Txsit03Rate_5, 6)
                        txsit03int.Txsit03Rate(5) = COMPToVar(sHPInt.Txsit03Rate_6, 6)
                        txsit03int.Txsit03Rate(6) = COMPToVar(sHPInt.Txsit03Rate_7, 6)
                        txsit03int.Txsit03Rate(7) = COMPToVar(sHPInt.Txsit03Rate_8, 6)
                        txsit03int.Txsit03Rate(8) = COMPToVar(sHPInt.Txsit03Rate_9, 6)
                        txsit03int.Txsit03Rate(9) = COMPToVar(sHPInt.Txsit03Rate_10, 6)
                End Select

                Return txsit03int
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT03.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Meets IMasterfileRetriever by handing the format name to this structure's AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new TXSIT03 boxed as IMasterfileRetriever. This value's own fields are not
        ''' filled, so callers must use the returned object.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

    Partial Public Structure TXSIT05
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Structures have no field initializers. This constructor is therefore where Tag,
        ''' ExtraData and the five arrays are created, and a TXSIT05 made with no argument leaves
        ''' all of them Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)

            ' An upper bound of 29 gives indices 0 to 29, thirty elements per array, matching the
            ' ArraySize(29) on each array field.
            Me.Txsit05MStat = New String(29) {}
            Me.Txsit05Over = New Double(29) {}
            Me.Txsit05NotOver = New Double(29) {}
            Me.Txsit05TaxBase = New Double(29) {}
            Me.Txsit05TaxPct = New Double(29) {}


        End Sub

        Public Tag As Object
        ''' <summary>
        ''' Copying this structure copies the dictionary reference, not the dictionary, so both
        ''' copies see the same entries.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' Returns the byte count of one record in the chosen layout. It takes Marshal.SizeOf of
        ''' the shared template instances declared at the end of this structure, and any name other
        ''' than QDBI gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' As in TXSIT03.FromString, the name is trimmed and upper-cased first. "qdbi" or
            ' " QDBI" returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


        ''' <summary>
        ''' Only the constructor gives the array fields below a value, and only after that can code
        ''' write by index.
        ''' </summary>
        Public Txsit05EffDate As Date
        Public Txsit05AuditDate As Date
        Public Txsit05AuditId As String
        Public Txsit05Comment As String
        Public Txsit05SupRate As Double
        Public Txsit05LowIncS As Double
        Public Txsit05LowIncM1 As Double
        Public Txsit05LowIncM2 As Double
        Public Txsit05LowIncH As Double
        Public Txsit05EstDed As Double
        Public Txsit05StdDedS As Double
        Public Txsit05StdDedM1 As Double
        Public Txsit05StdDedM2 As Double
        Public Txsit05StdDedH As Double
        Public Txsit05TaxCredit As Double
        ''' <summary>
        ''' 29 is the same upper bound used in the constructor's New String(29) {}, so thirty
        ''' entries per array.
        ''' </summary>
        <ArraySize(29)>
        Public Txsit05MStat() As String
        <ArraySize(29)>
        Public Txsit05Over() As Double
        <ArraySize(29)>
        Public Txsit05NotOver() As Double
        <ArraySize(29)>
        Public Txsit05TaxBase() As Double
        <ArraySize(29)>
        Public Txsit05TaxPct() As Double

        ''' <summary>
        ''' These are shared, so every TXSIT05 value uses the same two instances. GetSize needs only
        ''' their layout size, which Marshal.SizeOf takes from the type, so their array fields never
        ''' need to be set.
        ''' </summary>
        Private Shared sHPInt As New HPStruct()
        Private Shared sQDBIInt As New QDBIStruct()

    End Structure

#End Region

End Class
