Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase.BitSetUtil
Imports System.Collections.Generic

Partial Public Class PERPAY

#Region " D_ABT_INT_RULES "

    ''' <summary> 
    ''' Type structure for D_ABT_INT_RULES
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure D_ABT_INT_RULES
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Private Structures"

        'QDBI Data storage definition - used as an internal class
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            ''' <summary>
            ''' The fields total 237 characters: 21 in the keys and flags, 24 time fields of 8
            ''' (192), and 3 audit fields of 8 (24). AsString and FromString both depend on this
            ''' fixed width and field order, so any change to a SizeConst or to the order moves
            ''' every later field in the text record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DaiDiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DaiLeaveGroup() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNoSrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DaiSiteNoExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiLoadSiteFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiLoadEmpFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiIgnoreMaxFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend DaiUseMapFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs11() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsHrs1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs12() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsHrs2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs13() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsHrs3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs14() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsHrs4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs21() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsDays1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs22() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsDays2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs23() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsDays3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiFromHrs24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiToHrs24() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAbsDays4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DaiAuditTime() As Char
            Friend Function AsString() As String
                Try
                    'Get the size of our buffer
                    Dim iRecordSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    Dim qdbiBuffer(Marshal.SizeOf(Of QDBIStruct)(Me) - 1) As Byte
                    Dim qdbiBufferPtr As IntPtr = Marshal.AllocHGlobal(iRecordSize) 'Alloc a buffer
                    Try
                        Marshal.StructureToPtr(Of QDBIStruct)(Me, qdbiBufferPtr, True) 'Copy record to buffer
                        ' The byte array is sized to iRecordSize, so the whole marshaled record is
                        ' copied with nothing left over.
                        Marshal.Copy(qdbiBufferPtr, qdbiBuffer, 0, iRecordSize) 'Copy from buffer to byte array
                    Finally
                        Marshal.FreeHGlobal(qdbiBufferPtr) 'Free the buffer
                    End Try
                    Return ByteArrayToString(qdbiBuffer) 'Return the string
                Catch ex As Exception
                    ' The dialog is shown before the rethrow. The new ApplicationException carries
                    ' the message and stack trace only as text, because the original exception is
                    ' not attached as its inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    'Get the size of our record
                    Dim iRecordSize As Integer = Marshal.SizeOf(Of QDBIStruct)(Me)
                    'Create a buffer large enough to hold our record
                    Dim strBufferPtr As IntPtr
                    ' The string becomes one ANSI byte per character. The structure is then read
                    ' at its full record size from the start of this buffer, so a shorter string
                    ' is first padded with spaces to one whole record.
                    strBufferPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me)))) 'Copy record into buffer
                    'Move buffer into structure
                    Dim recQDBIStruct As QDBIStruct = CType(Marshal.PtrToStructure(strBufferPtr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(strBufferPtr)
                    Return recQDBIStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim strLen As Integer
                    strLen = Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array gives a blank record of spaces with the full record
                        ' length rather than an empty string.
                        Return New String(CType(Space$(1), Char), strLen)
                    Else
                        Dim sb As New StringBuilder
                        For Each byt As Byte In byteArray
                            ' Chr maps bytes 0 to 127 as ASCII. Bytes 128 to 255 go through the
                            ' system ANSI code page, so non-ASCII bytes in a record can come back
                            ' as different characters on machines with different code pages.
                            sb.Append(Chr(CInt(byt)))
                        Next
                        Return sb.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian, which uses two bytes per
                    ' character.
                    Dim encoding As New UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABT_INT_RULES.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

    End Structure

#End Region

#Region " D_APP_POSITION "

    ''' <summary> 
    ''' Type structure for D_APP_POSITION
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Structure D_APP_POSITION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' The Tag Property is provided to allow client Programs to reference whatever data structure they wish to with this pointer instead of having to re-create an entire data structure based on this D_APP_POSITION structure.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Defines an ExtraData Dictionary so external classes can pass global information to one another.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Defines an IsDirty flag to determine if this data is dirty and requires saving to the datbase
        ''' </summary>
        Public IsDirty As Boolean 'Flag to let users know record is dirty

        ''' <summary>
        ''' Constructor for D_APP_POSITION
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' A structure cannot declare a parameterless constructor, so the dummy argument is
            ' what lets callers get these members created. A default instance leaves Tag,
            ' ExtraData and PaperworkStatus as Nothing.
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)
            ' ReDim with an upper bound of 5 gives six elements, indices 0 through 5.
            ReDim Me.PaperworkStatus(5)
        End Sub

        ''' <summary>
        ''' Returns the current instantiated size of a D_APP_POSITION structure
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            ' The value is trimmed and upper-cased first. Any value other than "QDBI", including
            ' Nothing or an empty string, returns the size of HPStruct.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_APP_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

#Region "Private Structures"

        Private Shared sHPInt As New HPStruct


        ''' <summary>
        ''' This shared instance only gives Marshal.SizeOf a value to measure, so one copy serves
        ''' every D_APP_POSITION.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

#End Region

    End Structure

#End Region


End Class
