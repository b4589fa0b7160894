' Converts requisition-node records between fixed-width, column-aligned text and structures whose
' column widths come from marshaling attributes, and defines a requisition-queue record that can
' report the width of either layout. FromString pads the text to the layout's marshaled width,
' copies it as ANSI bytes into unmanaged memory and overlays the structure on them. AsString runs
' the other way: it marshals the structure into a byte buffer and turns each byte into one
' character. GetSize chooses the SQL ("QDBI") layout or the HP layout by name and returns its
' marshaled width. Every error handler shows a dialog and then rethrows.
Option Strict Off
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

#Region " MRQ: Master Requisition "

    Partial Public Structure M_REQ_NODE : Implements IMasterfileRetriever

        Partial Private Structure HPStruct

            ''' <summary>
            ''' Copies str into unmanaged memory as ANSI bytes and overlays the HP layout on them,
            ''' so each character fills one column. A shorter str is first padded with spaces to the
            ''' layout width, because PtrToStructure reads the full layout width.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct   'reads from fixed-length (column-aligned) 
                Try
                    ' SizeOf(Me) is the marshaled width of the HP layout, not its managed size,
                    ' and it sets how far the input is padded.
                    Dim size As Int32 = Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A Nothing str passes through unpadded, so StringToHGlobalAnsi returns a zero
                    ' pointer and PtrToStructure returns Nothing for it; the function then returns
                    ' a default structure. A str longer than the layout is not cut, and only the
                    ' first layout-width bytes are read.
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim structObj As Object = Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType)
                    If structObj Is Nothing Then FromString = Nothing Else FromString = DirectCast(structObj, HPStruct)
                    ' When str was Nothing, this frees a zero pointer, which does nothing.
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)

                Catch ex As Exception
                    ' Every handler in this file follows this pattern: it shows the message and
                    ' stack trace in a dialog, then throws an ApplicationException with the same
                    ' text. Callers therefore always receive that type, never the original
                    ' exception type.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' totalSize is used only to size the result for a Nothing array.
                    Dim totalSize As Int32 = Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as the layout's
                        ' marshaled width, so callers still get a full-width record.
                        ByteArrayToString = New String(CChar(Space(1)), totalSize) : Exit Function
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each [byte] As Byte In byteArray
                        ' Chr maps each byte to exactly one character through the current ANSI
                        ' code page, so the string is as long as the array. Zero bytes become NUL
                        ' characters and are not trimmed.
                        result.Append(Chr([byte]))
                    Next
                    ByteArrayToString = result.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' UnicodeEncoding produces UTF-16 little-endian bytes without a byte-order
                    ' mark, two per character, so "AB" gives 4 bytes. A Nothing str makes GetBytes
                    ' throw, and the handler turns that into an ApplicationException.
                    StringToByteArray = enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Private Structure QDBIStruct   'SQL Format Structure
            ''' <summary>
            ''' The SizeConst widths fix each column's place in the record, in declared order, and
            ''' add up to 161 characters. For example, RqndName follows the 3- and 12-character
            ''' columns, so it starts at character 15 and spans 30.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RqndDiNode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqndNode() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=30)> Friend RqndName() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqndNameAbbr() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqndQueue() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend RqndRule() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RqndUseInRoute() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RqndEvaluateRoute() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RqndPoAssign() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> Friend RqndDefReferral() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend RqndFlagsRfu() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=50)> Friend RqndRfu() As Char
            ''' <summary>
            ''' The audit date, time and id are plain 8-character text columns, and nothing in this
            ''' structure parses them.
            ''' </summary>
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqndAuditDate() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqndAuditTime() As Char
            <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend RqndAuditId() As Char

            Friend Function AsString() As String
                Try
                    ' bufferSize and the array length are the same marshaled width, so Copy fills
                    ' the array exactly.
                    Dim bufferSize = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim buffer As Byte() = New Byte(Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim pBuffer As IntPtr = Runtime.InteropServices.Marshal.AllocHGlobal(bufferSize)
                    Try
                        ' StructureToPtr writes each char array as its fixed-width column. The
                        ' Finally frees the unmanaged buffer even if marshaling or copying throws.
                        Runtime.InteropServices.Marshal.StructureToPtr(Me, pBuffer, True)
                        Runtime.InteropServices.Marshal.Copy(pBuffer, buffer, 0, bufferSize)
                    Finally
                        Runtime.InteropServices.Marshal.FreeHGlobal(pBuffer)
                    End Try

                    ' Because each byte becomes one character, the result is as long as the layout
                    ' and lines up column for column with the text FromString reads.
                    AsString = ByteArrayToString(buffer)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' These are the same steps as the HP FromString, applied to the SQL layout. If the
            ''' marshaled width is 161, a 100-character str gains 61 trailing spaces before the
            ''' overlay.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct   'reads from fixed-length (column-aligned) 
                Try
                    Dim size As Int32 = Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim iPtr As IntPtr = Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim structObj As Object = Runtime.InteropServices.Marshal.PtrToStructure(iPtr, Me.GetType)
                    If structObj Is Nothing Then FromString = Nothing Else FromString = DirectCast(structObj, QDBIStruct)
                    Runtime.InteropServices.Marshal.FreeHGlobal(iPtr)

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The shared sQDBIInt is measured here only to size the all-space result for a
                    ' Nothing array.
                    Dim totalSize As Int32 = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), totalSize) : Exit Function
                    End If

                    Dim result As New System.Text.StringBuilder
                    For Each [byte] As Byte In byteArray
                        result.Append(Chr([byte]))
                    Next
                    ByteArrayToString = result.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New System.Text.UnicodeEncoding()
                    ' This is the same UTF-16 conversion as in HPStruct, so the byte array is
                    ' twice the string's length.
                    StringToByteArray = enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_REQ_NODE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure

#End Region
#Region " MRQQ: Master Requisition Queues "

    Partial Public Structure M_REQ_QUEUE : Implements IMasterfileRetriever
        ''' <summary>
        ''' The String constructor sets Tag to a new Object. A default-initialized instance leaves
        ''' it Nothing.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' The String constructor creates ExtraData empty. On a default instance it is Nothing, so
        ''' adding to it would throw a NullReferenceException.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' These members are variable-length strings, and no fixed width is enforced on them here.
        ''' The audit stamp below is kept as a Date plus an Integer time rather than as text
        ''' columns.
        ''' </summary>
        Public RqqeDiQueue As String
        Public RqqeQueue As String
        Public RqqeName As String
        Public RqqeNameAbbr As String
        Public RqqeQueueType As String
        Public RqqeDftNotify As String
        Public RqqeDftApproval As String
        Public RqqeAutoApproval As String
        Public RqqeTimeOutNotify As String
        Public RqqeFlagsRfu As String
        Public RqqeTimeOutDays As String
        Public RqqeTimeOutDiUser As String
        Public RqqeTimeOutUser As String
        Public RqqeBuyerCode As String
        Public RqqeRfu As String
        Public RqqeAuditDate As Date
        Public RqqeAuditTime As Integer
        Public RqqeAuditId As String

        ''' <summary>
        ''' Only the marshaled size of these shared instances is used, by GetSize. Their field
        ''' values play no part in it.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' The argument is ignored. It exists because a structure cannot declare a parameterless
        ''' Sub New, and only this constructor creates Tag and ExtraData.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased first, so "qdbi" also selects the SQL layout
            ' width. Any other value, including Nothing or an empty string, returns the HP layout
            ' width.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the shared instance returns the SQL layout's marshaled
                    ' width, derived from its attributes.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    ' The labels GetSizeQDBI and GetSizeMPE tell the two branches apart in the
                    ' error text.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This branch also serves every unrecognized format name, so a misspelled
                    ' "QDBI" silently returns the HP width.
                    GetSize = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_REQ_QUEUE.  message>" & ex.Message.ToString &
                        "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure

#End Region
End Class
