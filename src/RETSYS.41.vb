' Converts fixed-layout structures to and from strings of one character per byte by passing them
' through unmanaged memory, and reports the byte size of a history record in either of two
' layouts. QDBIStruct's AsString marshals the structure into a buffer and turns each byte into a
' character through ByteArrayToString. FromString reverses this by padding the string to the
' structure size and marshalling it back. D_WRH_HISTORY keeps one shared instance of each layout
' so GetSize can measure it, and its public fields hold one history record. Failures are shown in
' a message box and then raised again as an ApplicationException.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS


    Partial Public Structure D_UT_RET_MASTER
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ' Convert a structure to a string.
            Friend Function AsString() As String
                ' Any marshalling failure is first shown to the user and then rethrown as an
                ' ApplicationException whose text carries the original message and stack trace, so
                ' callers see only that exception type.
                Try

                    ' size is the marshalled size of the structure, not its managed size, so arr
                    ' holds exactly the bytes StructureToPtr writes.
                    Dim size As Integer
                    Dim i As Integer
                    Dim arr As Byte()
                    Dim ptr As IntPtr

                    ' Get the required size.
                    size = Marshal.SizeOf(Me)

                    ' Allocate a byte array.
                    ReDim arr(size - 1)

                    ' Allocate some unmanaged memory.
                    ptr = Marshal.AllocHGlobal(size)

                    ' Copy to the unmanaged memory.
                    Try
                        ' The Finally below frees the buffer even when StructureToPtr or Copy
                        ' throws, so a failed conversion still releases the allocation.
                        Marshal.StructureToPtr(Me, ptr, True)

                        ' Copy to the byte array.
                        Marshal.Copy(ptr, arr, 0, size)

                        ' Free the unmanaged memory.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Copy to the string.
                    Return ByteArrayToString(arr)
                Catch Ex As Exception
                    MsgBox("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function

            ' Initialize a structure from a string.
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    ' The string is padded with spaces to at least the marshalled size before it
                    ' is copied out as ANSI, so the buffer PtrToStructure reads covers the whole
                    ' structure. For example, with a size of 40, "ABC" becomes 40 characters with
                    ' 37 trailing spaces. A longer string is copied whole, and the characters past
                    ' the structure size are not read.
                    Dim size As Integer
                    Dim ptr As IntPtr
                    Dim tmp As Object
                    Dim this As QDBIStruct
                    Dim retval As QDBIStruct

                    ' Get the required size.
                    size = Marshal.SizeOf(Me)

                    ' Copy to a pointer.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' Convert to a structure.
                    tmp = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When PtrToStructure yields Nothing, the result is a default-valued
                    ' QDBIStruct instead of a failed cast.
                    this = If(tmp Is Nothing, Nothing, CType(tmp, QDBIStruct))

                    ' Free the unmanaged memory.
                    Marshal.FreeHGlobal(ptr)

                    ' Return the result.
                    Return this
                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Each byte becomes one character through Chr, so the string length equals the byte
            ''' count. A Nothing array returns a string of spaces as long as the marshalled size of
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String


                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' Space(1) gives a single space, which is converted to a Char and repeated
                        ' size times.
                        Return New String(CType(Space(1), Char), size)
                    Else
                        Dim str As String = ""
                        For Each xByte As Byte In byteArray
                            str += Chr(xByte).ToString()
                        Next
                        Return str
                    End If
                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UTF-16 encoding gives two bytes per character, so "AB" becomes four bytes, unlike
            ''' the one character per byte mapping in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>RETSYS and structure>D_UT_RET_MASTER.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try

            End Function
        End Structure

    End Structure

    Partial Public Structure D_WRH_HISTORY
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The argument is not read. Calling this constructor gives Tag and ExtraData non-Nothing
        ''' values, whereas the default structure initializer leaves both reference fields Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' GetSize only measures these shared instances. Marshal.SizeOf depends on their type
        ''' layout, not on their field values.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32

            ' The value is trimmed and upper-cased first, so "qdbi" also selects the QDBI
            ' layout. Any other value, including Nothing, returns the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(D_WRH_HISTORY.sQDBIInt)
                Catch Ex As Exception
                    ' The QDBI branch reports its failures under the name GetSizeQDBI, and the
                    ' other branch reports its failures under GetSizeMPE.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try

            Else
                Try
                    GetSize = Marshal.SizeOf(D_WRH_HISTORY.sHPInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>D_WRH_HISTORY.  message>" + Ex.Message.ToString + "<stacktrace>" + Ex.StackTrace.ToString)
                End Try

            End If

        End Function

        Public Tag As Object
        ''' <summary>
        ''' ExtraData holds named values beyond the fixed fields and is Nothing unless the
        ''' constructor with an argument was used.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DwhWrNo As String
        Public DwhDiSsn As String
        Public DwhSsn0 As String
        Public DwhSsn As String
        ''' <summary>
        ''' DateTime fields default to DateTime.MinValue and Double fields to zero when the
        ''' structure is created without setting them.
        ''' </summary>
        Public DwhDatePaid As DateTime
        Public DwhCalcRetFlag As String
        Public DwhCreateRetFlag As String
        Public DwhDfltRepPeriod As String
        Public DwhDfltStrsServBegDate As DateTime
        Public DwhDfltStrsServEndDate As DateTime
        Public DwhDfltPersServDate As String
        Public DwhAcctclass As String
        Public DwhPayRate As Double
        Public DwhRateType As String
        Public DwhUnits As Double
        Public DwhPayType As String
        Public DwhStaDedProfle As String
        Public DwhPaySched As String
        Public DwhSui As String
        Public DwhTwin As String
        Public DwhRetBase As Double
        Public DwhRetCodes As String
        Public DwhPersWsc As String
        Public DwhRepPeriod As String
        Public DwhSvcBegDate As DateTime
        Public DwhSvcEndDate As DateTime
        Public DwhAuditId As String
        Public DwhAuditDate As DateTime
        ''' <summary>
        ''' The audit time is held as a 32-bit integer, separate from the DateTime audit date above.
        ''' </summary>
        Public DwhAuditTime As Int32
    End Structure

End Class
