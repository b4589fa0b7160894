Imports System.Runtime.InteropServices
Partial Public Class GLDSYS
    ''' <summary>
    ''' This structure links to the Data Base Definition (DBD) file for Request Groups (REQ-GROUP).
    ''' It describes information about REQ-GROUP.
    ''' </summary>
    Partial Public Structure M_REQ_GROUP
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure HPStruct
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sAns As String

                Try
                    'Get the size of variable being passed in
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank record as wide as the marshalled HP size.
                        ' An empty array gives an empty string.
                        Return New String(CChar(Space(1)), iSize)
                    Else
                        Dim sb As New Text.StringBuilder         '' Create a string builder
                        For Each by In byteArray
                            ' Chr maps each byte to exactly one character, so the string length
                            ' always equals the byte count. Bytes above 127 depend on the current
                            ' ANSI code page.
                            sb.Append(Chr(by))
                        Next
                        '' Convert the StringBuilder to string and return
                        sAns = sb.ToString
                    End If
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and then the caller still gets
                    ' the exception. The new ApplicationException carries only the text of the
                    ' original error, not the error itself as InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sAns
            End Function

            ''' <summary>
            ''' Get the byte array for a string using the Unicode encoding class
            ''' </summary>
            ''' <param name="str"></param>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding gives two bytes per character, for example 12 characters
                    ' become 24 bytes. This is not the one-byte-per-character form that
                    ' ByteArrayToString expects. A Nothing string throws, and the error is
                    ' reported below.
                    Dim encoding As New System.Text.UnicodeEncoding    '' Create Instance Of UnicodeEncoding To Convert String
                    '' Return Array Of Bytes Containing Unicode Characters
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Fixed-width REQ-GROUP record. Each Char array marshals as one ANSI byte per element, so
        ''' the record is 3+12+30+8+12+1+1+2+50+8+8+8 = 143 bytes. Changing any SizeConst changes
        ''' the record width and every offset after it.
        ''' </summary>
        Private Structure QDBIStruct

            '' <summary>    Encoded direct index pointers.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend RqgpDiGroup() As Char
            '' <summary>    REQ-GROUP key.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend RqgpGroup() As Char
            '' <summary>    REQ-GROUP name.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend RqgpName() As Char
            '' <summary>    REQ-GROUP name abbr.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqgpNameAbbr() As Char
            '' <summary>    REQ-GROUP default queue.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)>
            Friend RqgpDftQueue() As Char
            '' <summary>    REQ-GROUP disable global beg.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RqgpDisableGlobalBeg() As Char
            '' <summary>    REQ-GROUP disable global end.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend RqgpDisableGlobalEnd() As Char
            '' <summary>    REQ-GROUP flags rfu.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend RqgpFlagsRfu() As Char
            '' <summary>    Reserved for future use.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)>
            Friend RqgpRfu() As Char
            '' <summary>    Audit-trail date.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqgpAuditDate() As Char
            '' <summary>    Audit-trail time.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqgpAuditTime() As Char
            '' <summary>    Audit-trail user id.     </summary> 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend RqgpAuditId() As Char

            ''' <summary>
            ''' Performs a <b>ByteArrayToString</b> with the current instance of this structure.
            ''' </summary>
            Friend Function AsString() As String
                ' AsString writes one character per marshalled byte, so a default record gives a
                ' 143-character string. That width is what FromString reads back.
                Try

                    '' Get the length of this structure
                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    '' Create a byte array in preperation for conversion
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    '' Allocate some memory for the structure
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        '' Marshall it
                        Marshal.StructureToPtr(Me, ptr, True)

                        '' Copy to the byte array just created
                        Marshal.Copy(ptr, arr, 0, iLen)
                    Finally
                        '' Deallocate memory 
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    '' Give back the string representation of this structure
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Only the type and size of this instance are used, not its field values. The string
            ''' is first padded with spaces to SizeOf(Me) characters if shorter, because
            ''' PtrToStructure reads that many bytes from the ANSI copy of the string.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Dim qDbiReturn As QDBIStruct
                Try
                    '' Get the length of this structure
                    Dim iLen As Integer = Marshal.SizeOf(Me)

                    '' Allocate appropriate memory
                    Dim pMem As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))

                    '' Create the return structure
                    qDbiReturn = CType(Marshal.PtrToStructure(pMem, Me.GetType), QDBIStruct)

                    '' Deallocate memory
                    Marshal.FreeHGlobal(pMem)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

                ' This line is reached only on success, because the Catch block always throws.
                Return qDbiReturn
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Dim sAns As String

                Try
                    'Get the size of variable being passed in
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a blank record as wide as the marshalled QDBI
                        ' size. An empty array gives an empty string.
                        Return New String(CChar(Space(1)), iSize)
                    Else
                        Dim sb As New Text.StringBuilder         '' Create a string builder
                        For Each by In byteArray
                            ' Chr maps each byte to exactly one character, so the string length
                            ' always equals the byte count. Bytes above 127 depend on the current
                            ' ANSI code page.
                            sb.Append(Chr(by))
                        Next
                        '' Convert the StringBuilder to string and return
                        sAns = sb.ToString
                    End If
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and then the caller still gets
                    ' the exception. The new ApplicationException carries only the text of the
                    ' original error, not the error itself as InnerException.
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return sAns
            End Function

            ''' <summary>
            ''' Get the byte array for a string using the Unicode encoding class
            ''' </summary>
            ''' <param name="str"></param>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    ' UnicodeEncoding gives two bytes per character, for example 12 characters
                    ' become 24 bytes. This is not the one-byte-per-character form that
                    ' ByteArrayToString expects. A Nothing string throws, and the error is
                    ' reported below.
                    Dim encoding As New System.Text.UnicodeEncoding    '' Create Instance Of UnicodeEncoding To Convert String
                    '' Return Array Of Bytes Containing Unicode Characters
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_GROUP.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    ''' <summary>
    ''' This structure links to the Data Base Definition (DBD) file for Request Nodes (REQ-NODE).
    ''' It describes information about REQ-NODE.
    ''' </summary>
    Partial Public Structure M_REQ_NODE
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        ''' <summary>
        ''' ExtraData is Nothing unless the record was built with New(dummy).
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)     'user defined

        Dim IsDirty As Boolean

        ''' <summary>
        ''' Node.
        ''' </summary>
        Public RqndDiNode As String
        ''' <summary>
        ''' Node disp.
        ''' </summary>
        Public RqndNode As String
        ''' <summary>
        ''' Node name.
        ''' </summary>
        Public RqndName As String
        ''' <summary>
        ''' Node name abbr.
        ''' </summary>
        Public RqndNameAbbr As String
        ''' <summary>
        ''' Node default queue.
        ''' </summary>
        Public RqndDiQueue As String
        ''' <summary>
        ''' Node Queue
        ''' </summary>
        Public RqndQueue As String
        ''' <summary>
        ''' Node default rule.
        ''' </summary>
        Public RqndDiRule As String
        ''' <summary>
        ''' Node rule.
        ''' </summary>
        Public RqndRule As String
        ''' <summary>
        ''' Node use in route.
        ''' </summary>
        Public RqndUseInRoute As String
        ''' <summary>
        ''' Node evaluate route.
        ''' </summary>
        Public RqndEvaluateRoute As String
        ''' <summary>
        ''' Node po assign.
        ''' </summary>
        Public RqndPoAssign As String
        ''' <summary>
        ''' Node def referral.
        ''' </summary>
        Public RqndDefReferral As String
        ''' <summary>
        ''' Node flags rfu.
        ''' </summary>
        Public RqndFlagsRfu As String
        ''' <summary>
        ''' Reserved for future use.
        ''' </summary>
        Public RqndRfu As String
        ''' <summary>
        ''' Audit-trail date.
        ''' </summary>
        Public RqndAuditDate As Date
        ''' <summary>
        ''' Audit-trail time.
        ''' </summary>
        Public RqndAuditTime As Int32
        ''' <summary>
        ''' Audit trail user id.
        ''' </summary>
        Public RqndAuditId As String

#Region "2010-10-28 Marshalling"
        ''' <summary>
        ''' These shared instances are used only for sizing. Marshal.SizeOf takes the array widths
        ''' from SizeConst, so the unset arrays do not matter.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' Structures cannot declare a parameterless Sub New, so this constructor takes an unused
        ''' argument. A record made with New M_REQ_NODE() leaves Tag and ExtraData as Nothing.
        ''' </summary>
        Sub New(dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Retrieves the size in bytes of the structure.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim retval As Integer

            ' The name is trimmed and upper-cased first, so "qdbi" also matches. Any other
            ' value, including Nothing, falls through to the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    'Get length of structure
                    retval = Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else 'DATAFORMAT.HP
                Try
                    'Get length of structure
                    retval = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The error text here says GetSizeMPE for the HP branch.
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

            Return retval
        End Function

#End Region

    End Structure

End Class
