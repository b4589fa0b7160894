' Packs fixed-length records to strings and back using interop marshalling, and reports record
' sizes. QDBIStruct lays out fixed-width character fields in order; AsString marshals it into
' unmanaged memory, copies the raw bytes and turns each byte into one character. FromString
' reverses this by padding the input to the record length, copying it as ANSI and reading a new
' structure from that buffer. D_ABSENCE_LOG keeps its field values as managed types and sizes its
' records by measuring shared structure instances. Each routine shows any error in a message box
' and then rethrows it as an ApplicationException carrying the message and stack trace text.
Imports System
Imports System.Collections.Generic
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.Data
Imports TELTANOR.QSSDBBase
Imports TELTANOR.QSSVSBase
Imports LorroZo.TELTANORNetBase
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic


Partial Public Class PERPAY

Partial Public Structure DISTRICT_OPTION
Implements IMasterfileRetriever

    ''' <summary>
    ''' Sequential layout with the ANSI character set marshals the fields in declaration order at
    ''' one byte per character, so the record length is the sum of the SizeConst values: 3 + 5×4 +
    ''' 5×1 + 25 + 3×8 = 77 bytes.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> Private Structure QDBIStruct
        'TELTANORDataType
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PersUc As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend StrsUc As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend WsMo As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend WsDa As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend WsHr As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend PersStrip As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend StrsStrip As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend StrsOt As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DoWs As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Ac58Pc As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=25)> Friend Rfu As Char()
        ''' <summary>
        ''' The three audit fields of eight characters each close the record, taking its last 24
        ''' bytes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate As Char()
        <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime As Char()
        Friend Function AsString() As String
            'Purpose: Call this function to convert this structure to a string for writing it to disk
            Try
                Dim size As Integer
                ' The size comes from the marshalled layout, not from the managed arrays, so it
                ' stays 77 however long the Char arrays currently are.
                size = Marshal.SizeOf(Me)
                ' A VB array bound is an upper index, so size - 1 gives exactly size bytes.
                Dim MyByteArray(Marshal.SizeOf(Me) - 1) As Byte
                Dim nHandle = Marshal.AllocHGlobal(size)
                Try
                    Marshal.StructureToPtr(Me, nHandle, True)
                    ' Copies the marshalled bytes out before the unmanaged buffer is released.
                    Marshal.Copy(nHandle, MyByteArray, 0, size)
                Finally
                    ' Finally releases the buffer even when marshalling or copying throws.
                    Marshal.FreeHGlobal(nHandle)
                End Try
                ' The string has one character per byte, so its length equals the record length.
                Return ByteArrayToString(MyByteArray)
            Catch ex As Exception
                MsgBox("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The original exception is not attached as an inner exception; only its message
                ' and stack trace travel in the new message text.
                Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Returns a new structure and leaves the instance it is called on unchanged.
        ''' </summary>
        Friend Function FromString(ByVal str As String) As QDBIStruct
            'Purpose: Call this function to convert a string already read from disk back into this structure
            Try
                Dim size As Integer
                size = Marshal.SizeOf(Me)
                ' The string is copied as ANSI, one byte per character, and the structure is read
                ' straight from that buffer, so shorter input is first padded with spaces to the
                ' full record length.
                Dim strptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                Dim s As New QDBIStruct
                ' Only the first size bytes of the buffer are read, so longer input is cut off;
                ' for example "AB" becomes "AB" followed by 75 spaces, filling DiNo with "AB ".
                s = CType(Marshal.PtrToStructure(strptr, Me.GetType), QDBIStruct)
                Marshal.FreeHGlobal(strptr)
                Return s
            Catch ex As Exception
                MsgBox("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
            'Purpose: This function is called from QDBIStruct.AsString
            Try
                Dim sizeNeeded As Integer = Marshal.SizeOf(sQDBIInt)
                ' A missing array yields a string of spaces as long as the record, so callers
                ' still receive a full-width record.
                If (byteArray Is Nothing) Then Return New String(Space(1), sizeNeeded)
                Dim sb As New StringBuilder()
                For Each b As Byte In byteArray
                    ' Chr maps each byte to a single character, keeping one character per byte for
                    ' the ANSI round trip in FromString.
                    sb.Append(Chr(b))
                Next
                Return sb.ToString()
            Catch ex As Exception
                MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            'Purpose: this is used to convert a string to an array of bytes
            Try
                Dim UE As New UnicodeEncoding()
                ' UnicodeEncoding writes UTF-16 with two bytes per character, so the result is
                ' twice the string length and does not match the one-byte-per-character record
                ' layout.
                Return UE.GetBytes(str)
            Catch ex As Exception
                MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>DISTRICT_OPTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
    End Structure
End Structure

Partial Public Structure D_ABSENCE_LOG
    Implements IMasterfileRetriever

    Public Tag As Object
    Public ExtraData As Dictionary(Of String, Object)
    Public IsDirty As Boolean

    Public DiSsn As String
    Public Ssn0 As Integer
    Public Ssn As Integer
    Public DiNo As String
    Public SeqNo As String
    Public TransFlag As String
    Public ArNo As String
    Public HoursAbsent As Double
    Public UnitsDocked As Double
    Public UnitType As String
    Public BorrowFlag As String
    Public DateStart As Date
    Public DateEnd As Date
    Public DateEff As Date
    Public DockedAmt As Double
    Public DockProduced As String
    Public DockPosted As String
    Public LvGroup As String
    <ArraySize(9)> Public BaFlag As String()
    Public AddAuditId As String
    Public ChgAuditId As String
    Public DocAuditId As String
    Public DchAuditId As String
    Public AddAuditDate As Date
    Public ChgAuditDate As Date
    Public DocAuditDate As Date
    Public DchAuditDate As Date
    Public AddAuditTime As Integer
    Public ChgAuditTime As Integer
    Public DocAuditTime As Integer
    Public DchAuditTime As Integer
    Public SourceId As String
    Public Accrual As String
    Public AcrCorrected As String
    Public Orphaned As String
    Public OrphanMoved As String
    Public Category As String
    Public CatEntry As String
    Public Remark As String

    ''' <summary>
    ''' GetSize measures these shared instances, so each size is computed from the layout without
    ''' needing a populated record.
    ''' </summary>
    Private Shared sHPInt As New HPStruct
    Private Shared sQDBIInt As New QDBIStruct

    ''' <summary>
    ''' Structures cannot declare a parameterless constructor, so the unused argument only selects
    ''' this one; a default instance leaves Tag, ExtraData and BaFlag as Nothing.
    ''' </summary>
    Public Sub New(dummy As String)
        Me.Tag = New Object
        Me.ExtraData = New Dictionary(Of String, Object)
        ' ReDim with upper bound 9 creates ten elements, indexes 0 through 9.
        ReDim BaFlag(9)
    End Sub

    Public Shared Function GetSize(DataFormatString As String) As Integer
        ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI size; any other
        ' value, including an empty string, falls through to the HPStruct size.
        If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
                Return Marshal.SizeOf(sQDBIInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        Else
            Try
                Return Marshal.SizeOf(sHPInt)
            Catch ex As Exception
                MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_ABSENCE_LOG.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End If
    End Function
End Structure

End Class
