' Converts fixed-width text records to and from marshaled structure layouts and reports the sizes
' of those layouts. Inside M_ABT_AC_SCHED, QDBIStruct describes one record as a sequence of
' fixed-length character arrays. FromString copies a string into unmanaged memory and reads it
' back as the structure. AsString marshals the structure out and turns each byte back into one
' character. M_ABT_INDICES holds a record in ordinary managed fields and answers size queries
' through GetSize, which measures shared instances of its layouts. All the conversion and sizing
' methods show a failure in a message box, then rethrow it as ApplicationException.
Imports System.IO
Imports System.Runtime.InteropServices

Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

#Region "Master Files"
    'WARNING:  WHEN COPYING A PROGRAM, IT WILL RETURN REFERENCES TO LorroZo.Databases.PERPAY.{STRUCTURE NAME}.  e.g.,
    '   LorroZo.Databases.PERPAY.M_ABS_CONSTS.[MEMBER NAME]
    'When placed inside another structure, remove the reference to LorroZo.Databases.PERPAY and the underlying structure name.  e.g.,
    '   M_ABS_CONSTS.[MEMBER NAME]
    ''' <summary>
    ''' Maintains Action schedule data at the agency level.  Each actual action record is extended by the 
    ''' month represented by the Key, which is stored in beginning with AcsMonth_01 and continuing through
    ''' AcsMonth_12 based on the month code assigned by the Long Code Master (PerPay Enhancement Project V2.0)
    ''' </summary>
    Partial Public Structure M_ABT_AC_SCHED
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "Define Data Structures"

        ''' <summary>
        ''' Field order and SizeConst values fix the byte layout. Under the structure's default ANSI
        ''' marshaling each Char takes one byte, so the record totals 121 bytes: 45 for the leading
        ''' five fields, 40 for the leave groups, 12 for the month indicators and 24 for the audit
        ''' fields. Reordering or resizing any field shifts the offset of every later field.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend AcsDiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)>
            Friend AcsName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcsAbbrName As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsRollCode As Char()
            ''' <summary>
            ''' AcsLvgrp_1 begins at byte offset 45, after 3+2+30+8+2 bytes. The twenty two-byte
            ''' leave groups occupy offsets 45 through 84.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_12 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_13 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_14 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_15 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_16 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_17 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_18 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_19 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend AcsLvgrp_20 As Char()
            ''' <summary>
            ''' Month indicators take one byte each at offsets 85 through 96, with AcsMonthInd_1 at
            ''' 85 and AcsMonthInd_12 at 96.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_11 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend AcsMonthInd_12 As Char()
            ''' <summary>
            ''' The three 8-byte audit fields fill offsets 97 through 120, which closes the 121-byte
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcsAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcsAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend AcsAuditTime As Char()
            ''' <summary>
            ''' Marshals a copy of this record into a freshly allocated unmanaged block of the
            ''' layout size and copies those bytes into a managed array. ByteArrayToString then maps
            ''' each byte to one character, so the returned string is exactly as long as the layout.
            ''' </summary>
            Friend Function AsString() As String
               Try
                  Dim size As Integer = Marshal.SizeOf(Me)
                  Dim RV(Marshal.SizeOf(Me) - 1) As Byte
                  Dim PV As IntPtr = Marshal.AllocHGlobal(size)
                  Try
                     Marshal.StructureToPtr(Me, PV, True)
                     Marshal.Copy(PV, RV, 0, size)
                  Finally
                     ' Freeing in Finally releases the unmanaged block even when StructureToPtr or
                     ' Copy throws.
                     Marshal.FreeHGlobal(PV)
                  End Try
                  Return ByteArrayToString(RV)
               Catch e As Exception
                  ' The message box appears before the rethrow, so a failure waits on user
                  ' interaction. The new ApplicationException carries the original message and
                  ' stack trace only as text, not as an inner exception.
                  MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            End Function
            ''' <summary>
            ''' Returns a new record built from the text and leaves the current instance unchanged,
            ''' so callers must use the return value. Shorter text is space-padded to the layout
            ''' size first. A 100-character string gets 21 trailing spaces, so AcsDiNo takes
            ''' characters 1 to 3, AcsCode takes 4 to 5, and the fields past the text read as
            ''' spaces. PtrToStructure reads only the layout-size bytes, so any characters beyond
            ''' that are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
               Try
                  Dim size As Integer = Marshal.SizeOf(Me)
                  ' StringToHGlobalAnsi writes one byte per character, which matches the one-byte
                  ' Char fields of the layout. A Nothing string is passed through without padding.
                  Dim PV As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                  Dim ReturnValue As QDBIStruct = CType(Marshal.PtrToStructure(PV, Me.GetType), QDBIStruct)
                  Marshal.FreeHGlobal(PV)
                  Return ReturnValue
               Catch e As Exception
                  MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            End Function
            ''' <summary>
            ''' Uses Chr to turn each byte into one character, so the string has as many characters
            ''' as the array has bytes. A Nothing array instead yields a string of spaces as long as
            ''' the marshaled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
               Try
                  Dim ReturnLength As Integer = Marshal.SizeOf(sQDBIInt)
                  If byteArray Is Nothing Then Return New String(CChar(Space(1)), ReturnLength)
                  Dim sb As New System.Text.StringBuilder()
                  For Each by As Byte In byteArray
                     sb.Append(Chr(by))
                  Next
                  Return sb.ToString()
               Catch e As Exception
                  MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16 at two bytes per character, so this is not the reverse of
            ''' ByteArrayToString: a 121-character string becomes 242 bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
               Try
                  Return New System.Text.UnicodeEncoding().GetBytes(str)
               Catch e As Exception
                  MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_ABT_AC_SCHED.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            End Function
        End Structure     'QDBI File Data Layout and Size, in a structure

#End Region 'Define Data Structures

    End Structure     'M_ABT_AC_SCHED structure definition for the M_ABT_AC_SCHED file
#End Region 'Master Files

#Region "Indices"
    ''' <summary> Abt/Action/ S.S. Index’s </summary>
    ''' <remarks>
    ''' </remarks>
    Partial Public Structure M_ABT_INDICES
        Implements TELTANORNetBase.IMasterfileRetriever

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public AbiDiNo As String
        Public AbiLeaveGroup As String
        Public AbiArNo As String
        ''' <summary>
        ''' ReDim in the constructor gives AbiIndices and AbiAddlIndFlag upper bound 9, which is 10
        ''' elements, and AbiAddlIndices upper bound 89, which is 90 elements.
        ''' </summary>
        <ArraySize(9)>
        Public AbiIndices() As String
        <ArraySize(9)>
        Public AbiAddlIndFlag() As String
        <ArraySize(89)>
        Public AbiAddlIndices() As Integer
        Public AbiAuditId As String
        Public AbiAuditDate As Date
        Public AbiAuditTime As Integer
        Public AbiDockRateSource As String

        ''' <summary>
        ''' These shared instances let GetSize measure each layout with Marshal.SizeOf. Each is
        ''' created once and shared by every M_ABT_INDICES value.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the ignored dummy
        ''' argument is what lets callers run this initialization. A value created without it leaves
        ''' Tag, ExtraData and all three arrays as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim takes an upper bound, so this gives 10 elements indexed 0 through 9. The next
            ' line does the same, and AbiAddlIndices gets 90 elements, 0 through 89.
            ReDim AbiIndices(9)
            ReDim AbiAddlIndFlag(9)
            ReDim AbiAddlIndices(89)
        End Sub

        ''' <summary>
        ''' The format string is matched after trimming and uppercasing, so " qdbi " selects the
        ''' QDBI layout size. Any other text falls back to the size of the HP layout.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
               Try
                  Return Marshal.SizeOf(sQDBIInt)
               Catch e As Exception
                  MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            Else
               Try
                  Return Marshal.SizeOf(sHPInt)
               Catch e As Exception
                  MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                  Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_ABT_INDICES.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               End Try
            End If
        End Function

    End Structure     'M_ABT_INDICES structure definition for the M_ABT_INDICES file
#End Region 'Indices


End Class
