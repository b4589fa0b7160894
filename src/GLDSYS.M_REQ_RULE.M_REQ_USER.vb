' Converts fixed-layout record structures to and from flat strings and reports their marshaled
' byte sizes. The QDBIStruct inside M_REQ_RULE serializes itself by marshaling into unmanaged
' memory and mapping each byte to one character, and it rebuilds itself by padding a string to the
' marshaled size and marshaling it back. M_REQ_USER holds the user record's fields and the Tag,
' ExtraData and IsDirty slots, and GetSize picks between two layouts by a format name. On failure
' each method first shows a blocking message box, then throws an ApplicationException that carries
' only the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region " Structures for Masterfiles "

    Partial Public Structure M_REQ_RULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''''' <summary>
            ''''' Returns the structure as a packed string.
            ''''' </summary>
            ''''' <returns>Packed string representation of structure.</returns>
            Friend Function AsString() As String
                ' The result has one character per marshaled byte, so its length equals
                ' Marshal.SizeOf of this structure.
                Try
                    Dim iSize As Int32 = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteArray(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(iSize)
                    Try
                        ' The fields are laid out as their marshaling attributes define, not in
                        ' managed memory order, which is what gives the packed form.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pointer, True)
                        Runtime.InteropServices.Marshal.Copy(pointer, ByteArray, 0, iSize)
                    Finally
                        ' The Finally block releases the unmanaged buffer even when the marshal or
                        ' the copy throws.
                        Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    End Try
                    Return ByteArrayToString(ByteArray)
                Catch Ex As Exception
                    ' The dialog blocks until the user dismisses it, and only then is the
                    ' exception thrown.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            End Function

            ''''' <summary>
            ''''' Parses the argument string into a structure instance, whether the argument is completely or partially filled.
            ''''' </summary>
            ''''' <param name="str">The string to parse into this structure instance.</param>
            Friend Function FromString(str As String) As GLDSYS.M_REQ_RULE.QDBIStruct
                Try
                    Dim intSize As Int32 = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi allocates only the string's length plus a terminator.
                    ' For example, with a size of 100 and a 60-character input, 40 spaces are
                    ' appended so that PtrToStructure reads 100 bytes of string data. Longer input
                    ' is not trimmed, and characters past the size are ignored.
                    If str IsNot Nothing AndAlso str.Length < intSize Then str = str.PadRight(intSize)
                    ' The ANSI conversion gives one byte per character, which matches the
                    ' byte-per-character form that AsString produces.
                    Dim pointer As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str)
                    Dim structObject As Object = Runtime.InteropServices.Marshal.PtrToStructure(pointer, Me.GetType)
                    ' The boxed result is unboxed into a new copy; the instance this method was
                    ' called on is not changed.
                    Dim structInstance As GLDSYS.M_REQ_RULE.QDBIStruct = CType(structObject, GLDSYS.M_REQ_RULE.QDBIStruct)
                    ' Freeing the buffer is safe here because PtrToStructure has already copied
                    ' the data into the managed instance.
                    Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    Return structInstance
                Catch Ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    ' The size is used only for the Nothing case.
                    Dim iSize As Integer = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' When there are no bytes, the method returns a blank record with as many
                        ' spaces as the QDBI layout has bytes.
                        Return New String(CChar(Space(1)), iSize)
                    End If
                    Dim result As String = ""
                    For Each b As Byte In byteArray
                        ' Chr maps each byte to one character, so the string has exactly as many
                        ' characters as the array has bytes.
                        result &= Chr(b).ToString()
                    Next b
                    Return result
                Catch Ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 little-endian output with two bytes per
                    ' character. A 10-character string therefore gives 20 bytes.
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch Ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_RULE.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

    End Structure
#End Region


    Partial Public Structure M_REQ_USER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Required interface - leave alone "
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the unused
        ''' argument gives callers a way to get Tag and ExtraData allocated. An instance made with
        ''' New M_REQ_USER() leaves both as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public IsDirty As Boolean

#End Region

        Public RqusDiUser As String
        Public RqusUser As String
        Public RqusName As String
        Public RqusNotifyMethod As String
        Public RqusAbsent As String
        Public RqusAbsentNotify As String
        Public RqusRoutingEnabled As String
        Public RqusChangeReq As String
        Public RqusDeleteReq As String
        Public RqusQueueLegend As String
        Public RqusNotifyStatus As String
        Public RqusNotifyAddress As String
        Public RqusAbsenceEndDate As System.DateTime
        Public RqusMaintainUsers As String
        Public RqusMaintainGroups As String
        Public RqusMaintainQueues As String
        Public RqusMaintainNodes As String
        Public RqusMaintainRules As String
        Public RqusMaintainRoutes As String
        Public RqusSecurityRfu As String
        Public RqusSuperUser As String
        Public RqusChgLog As String
        Public RqusRfu As String
        Public RqusAuditDate As System.DateTime
        Public RqusAuditTime As Integer
        Public RqusAuditId As String

#Region "Class Definitions"
        ''' <summary>
        ''' This instance is kept only so that GetSize can measure the HP layout with
        ''' Marshal.SizeOf.
        ''' </summary>
        Private Shared sHPInt As New HPStruct

        ''' <summary>
        ''' This instance is kept only so that GetSize can measure the QDBI layout.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout. Any
            ' other value, including Nothing, returns the HP layout size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then
                Try
                    ' The size is the unmanaged marshaled size, which is set by the layout
                    ' attributes of the nested structure and not by the public fields above.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_USER.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_USER.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch Ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_USER.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_USER.  message>" & Ex.Message.ToString() & "<stacktrace>" & Ex.StackTrace.ToString())
                End Try
            End If
        End Function
#End Region

    End Structure

End Class
