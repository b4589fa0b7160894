' Defines fixed-width record layouts for the PERPAY masterfile structures and converts each layout
' between a structure and a string of equal length. AsString copies a structure into unmanaged
' memory and turns each resulting byte into one character, and FromString pads a string to the
' record size and marshals it back as ANSI text into a new structure. M_BONUS_CODE holds its
' values as ordinary managed fields. Its GetSize picks a record size from a format name by
' measuring shared, empty layout instances. Every conversion or sizing failure shows a message box
' and is then rethrown as an ApplicationException whose text includes the original message and
' stack trace.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORDataAccessLayer
Imports LorroZo.TELTANOREventLogging.EventLogging
Imports LorroZo.TELTANORMailer.Email
Imports LorroZo.TELTANORMessaging.Messaging
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.NetBaseCommon
Imports LorroZo.QSSNETBase.NETBaseSupport
Imports LorroZo.QSSNETBase.NETIniFiles
Imports LorroZo.TELTANORNetConstants
Imports LorroZo.QSSNETSSecurity
Imports LorroZo.TELTANORTransactionFiles.TransactionFiles
Imports LorroZo.SharedConstants
Imports LorroZo.SharedEnums
Imports SysCache2

Partial Public Class PERPAY

#Region "Structures"

#Region "M_BOARD_DATES"
    Partial Public Structure M_BOARD_DATES
        Implements IMasterfileRetriever

#Region "Qssdbi structure"

        '* Description : Declaration for Universal Sched Exp-Ter Work Dates
        <StructLayout(LayoutKind.Sequential, Pack:=1, Charset:=CharSet.Ansi, Size:=431)>
        Private Structure QDBIStruct

            ''' <summary>
            ''' The declared Size of 431 is what the fields add up to: 3 + 4 + 50 * 8 + 3 * 8
            ''' = 431 bytes, so every byte of a record belongs to a field (a larger Size left bytes
            ''' that no field wrote). Pack 1 and CharSet.Ansi make each Char exactly one byte
            ''' with no gaps between fields. If you add or widen a field, recheck it against this
            ''' total.
            ''' </summary>
            <VBFixedArray(2)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>
            Friend MbdDiNo() As Char

            ''' <summary>
            ''' VBFixedArray(3) declares bounds 0 to 3, which is four elements, and this matches
            ''' SizeConst:=4. The same pairing holds for every field in this layout: the
            ''' VBFixedArray bound is always one less than SizeConst, so both must be changed
            ''' together. MbdDiNo occupies offsets 0 to 2, and this field occupies offsets 3 to 6.
            ''' </summary>
            <VBFixedArray(3)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend MbdYrNo() As Char

            ''' <summary>
            ''' The first of fifty eight-character slots, starting at offset 7. Slot n begins at 7 +
            ''' 8 * (n - 1), so slot 2 starts at 15 and slot 50 starts at 399 and ends at 406.
            ''' Because fields marshal in declaration order under LayoutKind.Sequential, inserting
            ''' or reordering a slot shifts every later offset.
            ''' </summary>
            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_1() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_2() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_3() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_4() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_5() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_6() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_7() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_8() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_9() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_10() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_11() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_12() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_13() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_14() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_15() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_16() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_17() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_18() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_19() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_20() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_21() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_22() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_23() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_24() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_25() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_26() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_27() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_28() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_29() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_30() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_31() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_32() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_33() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_34() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_35() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_36() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_37() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_38() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_39() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_40() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_41() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_42() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_43() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_44() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_45() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_46() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_47() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_48() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_49() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdBoardDate_50() As Char

            ''' <summary>
            ''' The three trailing eight-character fields follow the last slot. MbdAuditId starts at
            ''' 407, MbdAuditDate at 415 and MbdAuditTime at 423, so the record's final byte is at
            ''' offset 430.
            ''' </summary>
            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdAuditId() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdAuditDate() As Char

            <VBFixedArray(7)> <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>
            Friend MbdAuditTime() As Char

            ''' <summary>
            ''' The structure is copied byte for byte into temporary unmanaged memory, which is then
            ''' read back into a managed array. The resulting string length always equals the
            ''' marshalled size: 431 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged layout, not the managed object. The
                    ' same value sizes both the managed buffer and the unmanaged block, so the
                    ' copy at the next step cannot overrun either one.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim StrBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(intSize)
                    Try
                        ' Each Char array is written as ANSI bytes at its field offset, so the
                        ' block now holds the record exactly as it would appear on disk.
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, StrBytes, 0, intSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block on both the success path
                        ' and the failure path, because StructureToPtr or Copy may throw after the
                        ' allocation has succeeded.
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(StrBytes)
                Catch ex As Exception
                    ' The message box blocks until it is dismissed, so this path needs an
                    ' interactive session before the exception reaches the caller.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    ' Callers see ApplicationException whatever the original exception type was,
                    ' so a catch that targets a specific marshalling exception will not match
                    ' here.
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' This returns a new structure and leaves Me unchanged. The string is copied to
            ''' unmanaged ANSI memory and the structure is read from the start of that block. The
            ''' read always covers the full SizeOf bytes, so a str shorter than a whole record is
            ''' first padded with spaces. Typically str is the output of AsString.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing string is passed through without padding. Any other string is
                    ' padded with spaces to the record size. For example, "ABC" becomes "ABC"
                    ' followed by 428 spaces. A longer string is not cut; only its first intSize
                    ' bytes are read into the structure.
                    Dim strctbytes As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    ' Me.GetType supplies the runtime type to build. Only the layout of Me matters
                    ' here, not its field values, which is why the result is a separate structure.
                    Dim strctresults As QDBIStruct = CType(Marshal.PtrToStructure(strctbytes, Me.GetType), QDBIStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' block can be released before the result is returned.
                    Marshal.FreeHGlobal(strctbytes)
                    Return strctresults
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim lenString As Integer
                    ' This size is used only in the Nothing case below. A non-empty array is
                    ' converted at whatever length it actually has.
                    lenString = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a string of spaces as long as
                        ' Marshal.SizeOf(sQDBIInt). Passing that string to FromString gives a
                        ' record whose every field is filled with spaces.
                        Return New String(CType(Space(1), Char), lenString)
                    End If
                    Dim builder As New System.Text.StringBuilder()
                    ' Chr turns each byte into one character, so the result has exactly as many
                    ' characters as the byte array has bytes: 431 in, 431 out. FromString converts
                    ' back with ANSI as well, which keeps field offsets aligned on a round trip.
                    For Each byteItem As Byte In byteArray
                        builder.Append(Chr(byteItem))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so a 431-character record becomes
            ''' 862 bytes. This is not the inverse of ByteArrayToString, which takes one byte per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding with no arguments is little-endian UTF-16. GetBytes writes
                    ' no byte-order mark, so "AB" becomes the four bytes 41 00 42 00. A Nothing
                    ' str makes GetBytes throw, and that exception ends up in the Catch below.
                    Dim str298 As New System.Text.UnicodeEncoding
                    Return str298.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region

#Region "Hostplus structure"

        Partial Private Structure HPStruct

            ''' <summary>
            ''' This follows the same marshal-and-copy path as QDBIStruct.AsString, but with
            ''' HPStruct's own layout. The string length therefore equals Marshal.SizeOf for
            ''' HPStruct, not 431.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim StrBytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim Ptr As IntPtr = Marshal.AllocHGlobal(intSize)
                    Try
                        Marshal.StructureToPtr(Me, Ptr, True)
                        Marshal.Copy(Ptr, StrBytes, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(Ptr)
                    End Try
                    Return ByteArrayToString(StrBytes)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' The padding target here is HPStruct's marshalled size, so a string built for the
            ''' QDBI layout is read as an HPStruct only when the two sizes and field offsets line
            ''' up.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    Dim strctbytes As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim strctresults As HPStruct = CType(Marshal.PtrToStructure(strctbytes, Me.GetType), HPStruct)
                    ' The block is freed only after PtrToStructure has copied the data out, and
                    ' the returned value keeps no reference to it.
                    Marshal.FreeHGlobal(strctbytes)
                    Return strctresults
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim lenString As Integer
                    ' This is the length of the space-filled string that is returned when
                    ' byteArray is Nothing. That string has one space per byte of the HPStruct
                    ' layout.
                    lenString = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), lenString)
                    End If
                    Dim builder As New System.Text.StringBuilder()
                    ' Each byte becomes one character, so a round trip through FromString keeps
                    ' every field at its offset as long as the ANSI code page maps these
                    ' characters back to the same bytes.
                    For Each byteItem As Byte In byteArray
                        builder.Append(Chr(byteItem))
                    Next
                    Return builder.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' Two bytes per character, so the result is twice the string's length and
                    ' cannot be passed back through FromString as a record.
                    Dim str298 As New System.Text.UnicodeEncoding
                    Return str298.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BOARD_DATES." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

#End Region


    End Structure
#End Region

#Region "M_BONUS_CODE"
    Partial Public Structure M_BONUS_CODE
        Implements IMasterfileRetriever
        ''' <summary>
        ''' New(dummy) sets this to a fresh Object. A structure created with the default constructor
        ''' leaves it Nothing.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' Only New(dummy) creates this dictionary. On a default-constructed M_BONUS_CODE it is
        ''' Nothing, and adding an entry would throw a NullReferenceException.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Starts as False on either kind of construction, because a Boolean field defaults to
        ''' False and neither constructor sets it.
        ''' </summary>
        Public IsDirty As Boolean


        ''' <summary>
        ''' The argument's value is never read. A structure cannot declare a parameterless Sub New,
        ''' so this overload is the one way to have Tag and ExtraData created together.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Like most of the fields below, this is held as a String of any length. Nothing here
        ''' limits it to a fixed record width.
        ''' </summary>
        Public MbcDiNo As String

        Public MbcYrNo As String

        Public MbcCode As String

        Public MbcName As String

        Public MbcAbbr As String

        Public MbcStubName As String

        Public MbcDPFlag As String

        Public MbcFteFactor As String

        Public MbcRetLoadFlag As String

        Public MbcRateType As String

        Public MbcManualFlag As String

        Public MbcLoadPcFlag As String

        Public MbcRetLoadPc As String

        Public MbcRetLoadCc As String

        Public MbcRfuFlag9 As String

        Public MbcRfuFlag10 As String

        ''' <summary>
        ''' MbcAmount, MbcAuditDate and MbcAuditTime are the only non-String fields. Their defaults
        ''' are 0, the minimum Date value and 0, not Nothing.
        ''' </summary>
        Public MbcAmount As Double

        Public MbcAuditId As String

        Public MbcAuditDate As Date

        Public MbcAuditTime As Integer


        ''' <summary>
        ''' These shared instances carry no record data. They exist so that Marshal.SizeOf(Object)
        ''' has a value to measure, and a single copy of each serves every M_BONUS_CODE.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct
        ''' <summary>
        ''' After trimming and upper-casing, only the text "QDBI" selects the 431-byte layout. Any
        ''' other value, including Nothing or an empty string, returns the HPStruct size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Trimming and upper-casing make " qdbi " match "QDBI", while "QDBI2" does not match
            ' and falls through to the HPStruct branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' This measures the QDBIStruct type visible from M_BONUS_CODE, so the returned
                    ' size follows that type's declared layout.
                    Return (Marshal.SizeOf(sQDBIInt))
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BONUS_CODE." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BONUS_CODE." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every format name other than QDBI lands here. A misspelled name is never
                    ' reported as an error and returns this size silently.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    ' The wording in these messages names the failing branch, which is what
                    ' distinguishes a failure here from one in the QDBI branch above.
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_BONUS_CODE." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_BONUS_CODE." _
                                       & "  message>" & ex.Message.ToString _
                                       & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure
#End Region

#End Region

End Class
