Imports LorroZo.Databases.Calculations
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Runtime.Serialization.Formatters.Binary
Imports IMAGE_CALCULATIONS_GLExpenseType = LorroZo.Databases.Calculations.GLExpenseType
Imports IMAGE_VOUCHERS = LorroZo.Databases.VOUCHERS
Imports IMAGE_DEPARTMENTS = LorroZo.Databases.DEPARTMENTS
Imports IMAGE_CALCULATIONS_EnumPreloadType = LorroZo.Databases.Calculations.EnumPreloadType

Partial Public Class GLDSYS

    Partial Public Structure BATCH
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " Batch Structure Definition "
        ''' <summary>
        ''' Field order and SizeConst values define the record layout. Sequential layout with
        ''' CharSet.Ansi marshals each Char as one byte with no padding, so the record is 96 bytes:
        ''' 12 for RefDist through YrNo, 30 for the description, 2 codes, 20 for five 4-character
        ''' dates, 8 audit, 4 flags, 16 reserved dates and 4 reserved. Resizing or reordering a
        ''' field shifts every later offset.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefDist() As Char              'Reference number (distri
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend RefYear() As Char              'Reference number (last d
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend No() As Char                   'Batch number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char                 'Distribution number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char                 'Fiscal Year number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char                 'Batch description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Kind() As Char                 '(B)enefit (I)nvestment (D
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status() As Char               '(O)pen (H)opper (R)eady (
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateOpen() As Char             'Date created
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateClosed() As Char           'Date closed by user (O/C/
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateReleased() As Char         'Date released
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DatePaid() As Char             'Date paid
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateHeld() As Char             'Date held
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditId() As Char              'User id.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AuditTime() As Char            'time of last change date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OverrideDd() As Char           'hard close/data entry flag
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend XDateCtl() As Char             'control date change flag
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RfuFlag3() As Char             'reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend RfuFlag4() As Char             'reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend XDueDateClosed() As Char       'Reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend XDueDateLast() As Char         'Reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Rfu() As Char                  'Reserved

            ''' <summary>
            ''' Produces the record as a string of exactly Marshal.SizeOf(Me) characters, one per
            ''' marshalled byte.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        ' Each Char array is written as SizeConst single ANSI bytes at its fixed
                        ' offset.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        ' arr already holds the copy, so freeing the buffer here does not affect the
                        ' returned string.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, and only then is the exception
                    ' thrown. The ApplicationException carries only the message and stack trace
                    ' text, not the original exception, so callers cannot catch the original type.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Builds a new structure from the leading characters of str. Me is used only for its
            ''' size and type, and its fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi converts with the system ANSI code page. PtrToStructure
                    ' then reads Marshal.SizeOf(Me) bytes from the start, so a shorter str is first
                    ' padded with spaces to 96 characters, and characters past that are ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim structObj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim returnFromString As HPStruct = CType(structObj, HPStruct)
                    ' PtrToStructure copies the bytes into new managed arrays, so the buffer can
                    ' be freed before the result is returned.
                    Marshal.FreeHGlobal(ptr)
                    Return returnFromString
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Nothing gives a blank record; otherwise the result is as long as the array passed
            ''' in.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)
                    ' The blank string is iSize characters wide, so callers can still cut fields
                    ' out by offset.
                    If byteArray Is Nothing Then                       'if nothing passed in, return string of proper size with blanks
                        Return New String(Microsoft.VisualBasic.Space(1), iSize) 'namespace has conflict with structure so fully qualify
                    Else
                        Dim s As String = ""                           'accumulate the string here
                        For Each chr As Byte In byteArray
                            ' Chr turns each byte into one character, so the result has one
                            ' character per byte and keeps every field at its byte offset. Values
                            ' 0 to 127 map as ASCII and 128 to 255 go through the ANSI code page.
                            ' A 96-byte array gives a 96-character string.
                            s &= Microsoft.VisualBasic.Chr(chr).ToString      'convert each byte in the array to char, append to string being returned
                        Next chr
                        Return s                                       'return the string to the caller.
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' The output is UTF-16 little-endian. A 96-character string gives 192 bytes,
                    ' twice the marshalled record size, so this is not the one-byte-per-field
                    ' layout that AsString produces.
                    Dim encoding As New System.Text.UnicodeEncoding()  'Unicode is two bytes per character
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        ''' <summary>
        ''' This layout is 123 bytes: 11 for RefDist, RefYear and No, 30 for the description, 2
        ''' codes, 40 for five 8-character dates, 16 audit, 4 flags, 16 reserved dates and 4
        ''' reserved. It has no DiNo or YrNo, so its offsets differ from the 96-byte layout after
        ''' No.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi)> _
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend RefDist() As Char                'Reference number (distri
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend RefYear() As Char                'Reference number (recive
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend No() As Char                     'Batch number
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend Desc() As Char                   'Batch description
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Kind() As Char                   '(B)enefit (I)nvestment (D
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend Status() As Char                 '(O)pen (H)opper (R)eady (
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateOpen() As Char               'Date created
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateClosed() As Char             'Date closed by user (O/C/
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateReleased() As Char           'Date released
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DatePaid() As Char               'Date paid
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateHeld() As Char               'Date held
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditId() As Char                'User id.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AuditTime() As Char              'time of last change date
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend OverrideDd() As Char             'hard close/data entry flag
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend XDateCtl() As Char               'control date change flag
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend FlagRfu3() As Char               'reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
            Friend FlagRfu4() As Char               'reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend XDueDateClosed() As Char         'Reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend XDueDateLast() As Char           'Reserved
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend Rfu() As Char                    'Reserved

            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(iSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The same rule holds here with 123 characters; anything after the 123rd
                    ' character is ignored.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim structObj As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim returnFromString As QDBIStruct = CType(structObj, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return returnFromString
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then                       'if nothing passed in, return string of proper size with blanks
                        Return New String(Microsoft.VisualBasic.Space(1), iSize) 'namespace has conflict with structure so fully qualify
                    Else
                        Dim s As String = ""                           'accumulate the string here
                        For Each chr As Byte In byteArray
                            s &= Microsoft.VisualBasic.Chr(chr).ToString      'convert each byte in the array to char, append to string being returned
                        Next chr
                        Return s                                       'return the string to the caller.
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' A 123-character string gives 246 bytes here.
                    Dim encoding As New System.Text.UnicodeEncoding()  'Unicode is two bytes per character
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BATCH.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region 'Batch Structure Definition

    End Structure

    Partial Public Structure BEN_DISTRIBUTION
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region " BEN_DISTRIBUTION Structure Definition "
        Public Tag As Object                                            'used by the create data base row to be able to identify created items.
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        'Application Fields
        Public WrNo As String                                           'reference number(w)
        Public DiNo As String                                           'reference number(d)
        Public DatePaid As Date                                         'Date distribution paid
        Public Amount As Double                                         'Amount of distribution
        Public DrAcctclass As String                                    'Benefit Class to be debited
        Public CrAcctclass As String                                    'Benefit Class to be credited
        Public BenClass As String                                       'Benefit Class
        Public VdNo As String                                           'Vendor Number
        Public FyNo As String                                           'Fiscal Year Closed in
        Public PostingCtl As String                                     'Posting Control Status (no/ok/x)
        Public ActualDatePaid As Date                                   'Actual Date Paid if it was changed with a DateControl control break.
        Public AuditDate As Date                                        'Date of last posting (today if created on this date)
        Public AuditId As String                                        'User id.
        ''' <summary>
        ''' For example, 13:45:30 is 13*3600 + 45*60 + 30 = 49530. The range is 0 to 86399.
        ''' </summary>
        Public AuditTime As Integer                                     'time of last change date (in seconds, (hours*3600)+(minutes*60)+seconds)

        ''' <summary>
        ''' Here these instances are only passed to Marshal.SizeOf. That result depends on the
        ''' layout attributes, not on field values, so their unset arrays do not change it.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
#End Region

        ''' <summary>
        ''' A VB structure cannot declare a parameterless Sub New, so this parameter exists only to
        ''' select this constructor and its value is ignored. A BEN_DISTRIBUTION created without it
        ''' has Tag and ExtraData left as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the fixed record width in bytes, which is also the character count of a record
        ''' string. Callers can use it to size reads and to slice records.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            Dim RowSize As Integer = 0

            ' The name is trimmed and upper-cased first, so "qdbi" also selects the 123-byte layout.
            ' Any other value, including Nothing or an empty string, falls through to the 96-byte
            ' layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Gives 123 for the QDBI layout.
                    RowSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Gives 96 for the HP layout.
                    RowSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            Return RowSize

        End Function

    End Structure

End Class
