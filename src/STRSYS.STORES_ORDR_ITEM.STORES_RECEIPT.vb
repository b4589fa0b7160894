' Defines two fixed-width character record layouts, HP and QDBI, for STORES_ORDR_ITEM, plus a
' STORES_RECEIPT structure whose GetSize reports how long a record is in either format. Each
' layout is a run of char arrays whose field order and SizeConst values fix where every field sits
' in the record. AsString marshals a layout value into unmanaged memory and reads it back as one
' character per byte. FromString goes the other way: it converts a string to ANSI and reads the
' structure from that buffer. On any failure the conversions show a message box and then throw an
' ApplicationException that carries the original message and stack trace as text.
Option Strict Off
Option Explicit On

Imports System.IO
Imports QSSNETBase
Imports TELTANORNetShared.LanguageExtensions
Imports LorroZo.QSSNETBase

Partial Public Class STRSYS

    'STORES_ORDR_ITEM - STRUCTURE'
    Partial Public Structure STORES_ORDR_ITEM
        Implements QSSNETBase.IMasterfileRetriever

        'STRUCTURES FOR FILE DECLARATION'
        Private Structure HPStruct
            'HP SPECIFIC -- DO NOT MODIFY'
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiNo() As Char
            ''' <summary>
            ''' Each VBFixedArray upper bound is one less than its SizeConst, so the VB array and
            ''' the marshaled field have the same length. The HP char fields add up to 124
            ''' characters. Changing any SizeConst, or the order of the fields, shifts every later
            ''' field in the record string.
            ''' </summary>
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYrNo() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SoNo() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend Zero() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiNo1() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo1() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYrNo1() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SoNo1() As Char
            'Primary Key'
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SkDiNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SkWhNo() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend SkYrNo() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            ''' <summary>
            ''' OrderAmt and UnitPrice are 6 raw characters each in this layout, while the QDBI
            ''' layout gives them 12 each, so the same amount has a different width in each format.
            ''' </summary>
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend OrderAmt() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend UnitPrice() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
            ''' <summary>
            ''' Rfu is the last 40 characters of the HP record and has no counterpart in the QDBI
            ''' layout.
            ''' </summary>
            <VBFixedArray(40 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu() As Char
            'END DO NOT MODIFY'

            Friend Function AsString() As String
                ' Me is marshaled into a new unmanaged block of SizeOf(Me) bytes, which is then
                ' copied into arr. The inner Finally frees that block even when StructureToPtr or
                ' Copy throws.
                Try
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size_Renamed)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size_Renamed)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Chr turns each marshaled byte into one character, so the string is as long
                    ' as the marshaled record: 124 characters for the HP layout when each char
                    ' takes one byte. That string has the shape FromString expects.
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    ' MsgBox blocks until the user dismisses it, and only then is the
                    ' ApplicationException thrown. The original exception survives only as text in
                    ' the new message, not as InnerException.
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' The string is converted to ANSI and PtrToStructure reads SizeOf(Me) bytes from it,
            ''' so a shorter string is first padded with spaces to the full record length.
            ''' Characters outside the ANSI code page do not come back unchanged. A new value is
            ''' returned and Me is left as it was.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Nothing goes to StringToHGlobalAnsi without padding. A string longer than
                    ' the record is not cut, but PtrToStructure reads only the structure's size
                    ' from the start of the buffer, so any extra characters are ignored.
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size_Renamed)))
                    ' Fields are filled in declaration order: the first 2 characters become
                    ' RefDiNo, the next 2 RefWhNo, the next 2 RefYrNo, then 6 for SoNo, and so on
                    ' down to Rfu.
                    Dim retval As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' The unmanaged buffer can be freed here because PtrToStructure has already
                    ' copied its characters into the managed arrays of retval.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is used only when byteArray is Nothing. In that case the result is
                    ' a run of spaces as long as the record measured from sHPInt, which FromString
                    ' can still read as a blank record.
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size_Renamed)
                    End If
                    Dim data As New System.Text.StringBuilder
                    Dim byt As Byte
                    ' Chr maps bytes 0 to 127 directly and higher bytes through the current ANSI
                    ' code page, matching the ANSI conversion FromString applies on the way back.
                    ' Zero bytes become NUL characters in the string rather than being dropped.
                    For Each byt In byteArray
                        data.Append(Chr(byt))
                    Next byt
                    Return data.ToString()
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian output, two bytes per character. Those
            ''' bytes do not line up with the one-byte-per-char record that AsString and FromString
            ''' marshal.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

        'QDBIStructure'
        Private Structure QDBIStruct
            'QDBI SPECIFIC DO NOT MODIFY'
            <VBFixedArray(3 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDiNo() As Char
            ''' <summary>
            ''' The QDBI layout has no Zero, RefDiNo1 to SoNo1, DiNo, WhNo, YrNo, SkDiNo, SkWhNo,
            ''' SkYrNo or Rfu fields. It widens RefDiNo to 3, RefYrNo to 4, and the date, operator
            ''' and timestamp fields to 8, for 91 characters in all.
            ''' </summary>
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYrNo() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SoNo() As Char
            <VBFixedArray(4 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <VBFixedArray(6 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char
            <VBFixedArray(12 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend OrderAmt() As Char
            <VBFixedArray(12 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> Friend UnitPrice() As Char
            <VBFixedArray(2 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> Friend Status() As Char
            <VBFixedArray(8 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char
            <VBFixedArray(8 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend DateChged() As Char
            <VBFixedArray(8 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char
            <VBFixedArray(8 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdChg() As Char
            ''' <summary>
            ''' TimeStamp is the last QDBI field, so a QDBI record string ends after character 91.
            ''' </summary>
            <VBFixedArray(8 - 1), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char
            'END QDBI SPECIFIC DO NOT MODIFY'
            Friend Function AsString() As String
                ' This works the same way as the HP AsString but over the QDBI layout. With one
                ' byte per char, the returned string is 91 characters long.
                Try
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim arr(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size_Renamed)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, arr, 0, size_Renamed)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' As in the HP layout, a shorter string is padded with spaces to the record length,
            ''' because PtrToStructure reads the full structure size from the converted buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                ' Fields are read in QDBI order, so characters 1 to 3 become RefDiNo and
                ' characters 4 to 5 become RefWhNo. A string shaped for the HP layout would
                ' therefore split at different places and fill the wrong fields.
                Try
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ptr As System.IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size_Renamed)))
                    Dim retval As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    Return retval
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This measures the shared sQDBIInt, so a Nothing array yields spaces as long
                    ' as the QDBI record rather than the HP one.
                    Dim size_Renamed As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size_Renamed)
                    End If
                    Dim data As New System.Text.StringBuilder
                    Dim byt As Byte
                    For Each byt In byteArray
                        data.Append(Chr(byt))
                    Next byt
                    Return data.ToString()
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' As in the HP structure, this yields two UTF-16 bytes per character, not the
            ''' marshaled record bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>STORES_ORDR_ITEM.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure
    End Structure

    Partial Public Structure STORES_RECEIPT
        Implements QSSNETBase.IMasterfileRetriever

        'Standard Database Status Flags'
        Public Tag As Object
        ''' <summary>
        ''' Tag and ExtraData are created only by the Sub New(String) constructor. A STORES_RECEIPT
        ''' made with New STORES_RECEIPT() or left at its default value has both set to Nothing, so
        ''' code that indexes ExtraData must check for that.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' The string fields from RefDiNo through SkNo carry the same names, in the same order, as
        ''' the leading char fields of the HP layout. They are plain .NET strings with no fixed
        ''' length.
        ''' </summary>
        Public RefDiNo As String
        Public RefWhNo As String
        Public RefYrNo As String
        Public SoNo As String
        Public Zero As String
        Public RefDiNo1 As String
        Public RefWhNo1 As String
        Public RefYrNo1 As String
        Public SoNo1 As String
        Public LineNo As String
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkYrNo As String
        Public SkNo As String
        ''' <summary>
        ''' ReceiptAmt, Value and the two ratios are Doubles, while the record layouts above store
        ''' their amount and price fields as fixed-width characters.
        ''' </summary>
        Public ReceiptAmt As Double
        Public Value As Double
        Public RatioUoo As Double
        Public RatioUoi As Double
        Public DamagedFlag As String
        ''' <summary>
        ''' The dates here are Date values, whereas the HP layout gives DateAdded and DateChged 4
        ''' characters and the QDBI layout gives them 8.
        ''' </summary>
        Public DateStamp As Date
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        ''' <summary>
        ''' TimeStamp is an Integer here but is 4 characters in the HP layout and 8 in the QDBI
        ''' layout.
        ''' </summary>
        Public TimeStamp As Integer
        Public Rfu As String

        ''' <summary>
        ''' These are default structure values, so their char arrays are Nothing. Marshal.SizeOf
        ''' works from the type's declared layout, so these values are enough for GetSize to
        ''' measure.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' VB structures cannot declare a parameterless Sub New, so the parameter exists to let
        ''' callers run this initialisation. Its value is never read.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased, and then only "QDBI" selects the QDBI layout. Any
        ''' other value, including Nothing or an empty string, returns the HP layout size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trim and UCase let " qdbi " select the QDBI size, which is 91 under one byte per
            ' char. "Q DBI" keeps its inner space after trimming, so it falls to the Else branch
            ' and gets the HP size of 124.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP branch labels its error GetSizeMPE and the QDBI branch labels its
                    ' error GetSizeQDBI, so the message shows which layout failed to measure.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As System.Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>STRSYS and structure>STORES_RECEIPT.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
    End Structure

End Class
