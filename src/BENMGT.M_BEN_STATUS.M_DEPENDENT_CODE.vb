' Converts two masterfile record types between their fields and fixed-width single-byte strings in
' one of two layouts, chosen by a format name: "QDBI", or any other name, which selects the HP
' layout (67 and 54 bytes for M_BEN_STATUS). For M_BEN_STATUS, AsString copies each field into a
' shared layout structure, marshals it to unmanaged memory and reads it back as bytes, one
' character per byte. FromString runs the reverse: it marshals a padded string into a fresh layout
' structure and converts each field back into a new value. The IMasterfileRetriever methods only
' forward to these two. For M_DEPENDENT_CODE, the code here holds its fields, a constructor that
' creates Tag and ExtraData, and GetSize, which reports either layout's record length.
Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class BENMGT

#Region "M_BEN_STATUS structure"

    Partial Public Structure M_BEN_STATUS
        Implements IMasterfileRetriever

#Region "Private type functions"
        'public MasterfileRetrieverInterface functions
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Trimming and upper-casing first means "qdbi" or " Qdbi " also pick the QDBI layout.
            ' Any other value falls to the HP branch below, including Nothing, which Trim turns
            ' into an empty string.
            Dim UCDataFormatString As String = Trim(UCase(DataFormatString))
            If UCDataFormatString = "QDBI" Then ' QDBI String
                Try
                    ' The fields are written into the shared sQDBIInt rather than a local, and
                    ' that same instance is serialized at the Return. All the writes must
                    ' therefore come before its AsString call, and each call overwrites whatever
                    ' the previous call left there.
                    With sQDBIInt
                        If BbsDist IsNot Nothing Then
                            ' The district takes 3 characters here against 2 in the HP layout.
                            ' PadRight only lengthens, so a short value reaches InflateString
                            ' already space-filled to 3, while a longer value is passed whole and
                            ' the width argument governs the rest.
                            .BbsDist = QSSHPNET.InflateString(BbsDist.PadRight(3), 3, "0", False)
                        Else
                            ' A Nothing field is sent as blanks of the same width, so every layout
                            ' field gets a value and the record keeps its full length. The same
                            ' pattern repeats for each string field below.
                            .BbsDist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If BbsStatus IsNot Nothing Then
                            .BbsStatus = QSSHPNET.VBStrToHPStr(BbsStatus.PadRight(2), 2)
                        Else
                            .BbsStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Date and time become unsigned numeric text in the 8-character QDBI
                        ' fields. The time is given width 8 here against 6 in the HP branch.
                        .BbsAuditDate = QSSHPNET.VBDateToHPUnsignedNum(BbsAuditDate)
                        .BbsAuditTime = QSSHPNET.VarToHPUnsignedNum(BbsAuditTime, 8, 0)
                        ' The audit id is 8 wide in QDBI but 4 in HP. The name (30) and
                        ' abbreviation (8) widths are the same in both layouts.
                        If BbsAuditId IsNot Nothing Then
                            .BbsAuditId = QSSHPNET.VBStrToHPStr(BbsAuditId.PadRight(8), 8)
                        Else
                            .BbsAuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If BbsName IsNot Nothing Then
                            .BbsName = QSSHPNET.VBStrToHPStr(BbsName.PadRight(30), 30)
                        Else
                            .BbsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BbsNameAbbr IsNot Nothing Then
                            .BbsNameAbbr = QSSHPNET.VBStrToHPStr(BbsNameAbbr.PadRight(8), 8)
                        Else
                            .BbsNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Marshals the filled structure into 67 single-byte characters. A failure
                        ' inside is shown and wrapped once there, then shown and wrapped again by
                        ' the Catch below, so the user sees two message boxes.
                        Return Me.sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    ' The error is first shown in a modal message box, then rethrown as
                    ' ApplicationException. Its message carries the original message and stack
                    ' trace as text, and the original exception is not attached as an inner
                    ' exception. Every Catch in this code follows this pattern.
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else ' If UCDataFormatString = "QDBI" Then ' QDBI String
                Try
                    ' The HP branch runs the same steps against the shared sHPInt, but the
                    ' district is converted as plain text of width 2 instead of being inflated to
                    ' width 3.
                    With sHPInt
                        If BbsDist IsNot Nothing Then
                            .BbsDist = QSSHPNET.VBStrToHPStr(BbsDist.PadRight(2), 2)
                        Else
                            .BbsDist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If BbsStatus IsNot Nothing Then
                            .BbsStatus = QSSHPNET.VBStrToHPStr(BbsStatus.PadRight(2), 2)
                        Else
                            .BbsStatus = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' Date and time are packed with the COMP converters into HPStruct's 4-byte
                        ' fields; the time uses width 6.
                        .BbsAuditDate = QSSHPNET.VBDateToCOMP(BbsAuditDate)
                        .BbsAuditTime = QSSHPNET.VarToCOMP(BbsAuditTime, 6, 0)
                        If BbsAuditId IsNot Nothing Then
                            .BbsAuditId = QSSHPNET.VBStrToHPStr(BbsAuditId.PadRight(4), 4)
                        Else
                            .BbsAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        If BbsName IsNot Nothing Then
                            .BbsName = QSSHPNET.VBStrToHPStr(BbsName.PadRight(30), 30)
                        Else
                            .BbsName = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If BbsNameAbbr IsNot Nothing Then
                            .BbsNameAbbr = QSSHPNET.VBStrToHPStr(BbsNameAbbr.PadRight(8), 8)
                        Else
                            .BbsNameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Yields a 54-character string, one character for each byte of HPStruct.
                        Return Me.sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If 'If UCDataFormatString = "QDBI" Then ' QDBI String
        End Function

        ''' <summary>
        ''' Builds and returns a new value. Me and the shared layout structures are left unchanged,
        ''' because each layout FromString returns a fresh structure instead of filling sQDBIInt or
        ''' sHPInt.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BEN_STATUS
            Try
                Dim ResultValue As New M_BEN_STATUS(Nothing)
                Dim UCDataFormatString As String = Trim(UCase(DataFormatString))
                If UCDataFormatString = "QDBI" Then ' QDBI String
                    ' With works on the freshly returned QDBIStruct. Each field is converted back
                    ' from its QDBI text form.
                    With sQDBIInt.FromString(str)
                        ' The 3-character QDBI district is deflated to width 2 with "0", the width
                        ' the HP layout stores, so both branches produce the district at 2
                        ' characters.
                        ResultValue.BbsDist = QSSHPNET.DeflateString(.BbsDist, 2, "0", True)
                        ResultValue.BbsStatus = QSSHPNET.HPStrToVBStr(.BbsStatus)
                        ResultValue.BbsAuditDate = QSSHPNET.HPUnsignedNumToVBDate(.BbsAuditDate)
                        ResultValue.BbsAuditTime = QSSHPNET.HPUnsignedNumToVar(.BbsAuditTime, 0)
                        ResultValue.BbsAuditId = QSSHPNET.HPStrToVBStr(.BbsAuditId)
                        ResultValue.BbsName = QSSHPNET.HPStrToVBStr(.BbsName)
                        ResultValue.BbsNameAbbr = QSSHPNET.HPStrToVBStr(.BbsNameAbbr)
                    End With
                Else ' If UCDataFormatString = "QDBI" Then ' QDBI String
                    ' The HP branch reverses the HP writes: plain string conversion for the
                    ' district and text fields, and the COMP converters for date and time.
                    With sHPInt.FromString(str)
                        ResultValue.BbsDist = QSSHPNET.HPStrToVBStr(.BbsDist)
                        ResultValue.BbsStatus = QSSHPNET.HPStrToVBStr(.BbsStatus)
                        ResultValue.BbsAuditDate = QSSHPNET.COMPToVBDate(.BbsAuditDate)
                        ResultValue.BbsAuditTime = QSSHPNET.COMPToVar(.BbsAuditTime, 0)
                        ResultValue.BbsAuditId = QSSHPNET.HPStrToVBStr(.BbsAuditId)
                        ResultValue.BbsName = QSSHPNET.HPStrToVBStr(.BbsName)
                        ResultValue.BbsNameAbbr = QSSHPNET.HPStrToVBStr(.BbsNameAbbr)
                    End With
                End If 'If UCDataFormatString = "QDBI" Then ' QDBI String
                Return ResultValue
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        'public MasterfileRetrieverInterface functions
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' obj is not read. The string always comes from Me's own fields through AsString,
            ' under the same format-name rule.
            Return Me.AsString(DataFormatString)
        End Function
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' Returns the new value boxed as IMasterfileRetriever. Me itself is not changed, so
            ' callers must keep the returned object.
            Return Me.FromString(str, DataFormatString)
        End Function

#End Region

#Region "Private type structures"
        'Private structure for HP Extraction
        <StructLayout(LayoutKind.Sequential)> Private Structure HPStruct
            '2-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BbsDist As Char()
            '2-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BbsStatus As Char()
            '4-byte comp-3 unsigned integer.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BbsAuditDate As Char()
            '4-byte comp-3 unsigned integer.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BbsAuditTime As Char()
            '4-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BbsAuditId As Char()
            '30-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend BbsName As Char()
            '8-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BbsNameAbbr As Char()

#Region "HP Structure Supporting Functions"

            ''' <summary>
            ''' Serializes this layout by marshaling it into an unmanaged block of Marshal.SizeOf
            ''' bytes, 54 for HPStruct. It copies those bytes back into a managed array and turns
            ''' each byte into one character.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' create byte array to copy unsafe structure into
                    Dim byteStruct As Byte()
                    Dim intStructLen As Integer
                    Dim ResultString As String
                    intStructLen = Marshal.SizeOf(Me)
                    ' The array gets exactly the record length, so Marshal.Copy below fills it
                    ' completely and the resulting string is 54 characters.
                    ReDim byteStruct((Marshal.SizeOf(Me)) - 1)
                    ' initialize unsafe memory block
                    Dim structBlockPtr As IntPtr = Marshal.AllocHGlobal(intStructLen)
                    ' copy managed structure into unsafe memory block
                    Try
                        ' Each Char array is written as SizeConst single bytes in declaration
                        ' order, which fixes the offsets: BbsDist 0, BbsStatus 2, BbsAuditDate 4,
                        ' BbsAuditTime 8, BbsAuditId 12, BbsName 16, BbsNameAbbr 46. Reordering or
                        ' resizing a field shifts every later offset.
                        Marshal.StructureToPtr(Me, structBlockPtr, True)
                        ' copy unsafe memory block into byte array
                        Marshal.Copy(structBlockPtr, byteStruct, 0, intStructLen)
                        ' free previously allocated unsafe memory block
                    Finally
                        ' Finally frees the block even when the copy fails, before the outer Catch
                        ' reports the error.
                        Marshal.FreeHGlobal(structBlockPtr)
                    End Try
                    ResultString = ByteArrayToString(byteStruct)
                    Return ResultString
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Reads a record string into a new HPStruct. Me supplies only its size and type, and
            ''' its own fields are not changed.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim intStructLen As Integer
                    intStructLen = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI bytes with a terminating zero. PtrToStructure
                    ' reads the full record length from that copy, so a shorter str is first padded
                    ' with spaces to 54 characters.
                    Dim structBlockPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructLen)))
                    ' PtrToStructure reads exactly 54 bytes from the block. Characters beyond that
                    ' in a longer str are ignored, so a 60-character str yields the same structure
                    ' as its first 54 characters.
                    FromString = CType(Marshal.PtrToStructure(structBlockPtr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(structBlockPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string is as long as the array. A
            ''' Nothing array yields a blank string of the HP record length, 54 spaces, but AsString
            ''' always passes a sized array.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim intStructLen As Integer
                    ' sHPInt is the containing structure's shared HP instance. Here it is measured
                    ' only for the blank fallback below.
                    intStructLen = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), intStructLen)
                    Else
                        Dim result As New StringBuilder
                        For Each by As Byte In byteArray
                            result.Append(Chr(by))
                        Next
                        Return result.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes through UnicodeEncoding as UTF-16, two bytes per character, so "AB" gives 4
            ''' bytes, not 2.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes([str])
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

        'Private structure for QDBI0540 Extraction
        <StructLayout(LayoutKind.Sequential)> Private Structure QDBIStruct
            '3-byte msdos numeric character string.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend BbsDist() As Char
            '2-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BbsStatus() As Char
            '8-byte msdos numeric character string.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BbsAuditDate() As Char
            '8-byte msdos numeric character string.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BbsAuditTime() As Char
            '8-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BbsAuditId() As Char
            '30-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
            Friend BbsName() As Char
            '8-byte hp-display string (0-terminated).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend BbsNameAbbr() As Char

#Region "Qdbi0540 Structure Supporting Functions"
            ''' <summary>
            ''' Runs the same marshaling round trip as HPStruct.AsString and yields 67 characters
            ''' for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' create byte array to copy unsafe structure into
                    Dim byteStruct As Byte()
                    Dim intStructLen As Integer
                    Dim ResultString As String
                    intStructLen = Marshal.SizeOf(Me)
                    ReDim byteStruct((Marshal.SizeOf(Me)) - 1)
                    ' initialize unsafe memory block
                    Dim structBlockPtr As IntPtr = Marshal.AllocHGlobal(intStructLen)
                    ' copy managed structure into unsafe memory block
                    Try
                        ' Offsets for this layout: BbsDist 0, BbsStatus 3, BbsAuditDate 5,
                        ' BbsAuditTime 13, BbsAuditId 21, BbsName 29, BbsNameAbbr 59, ending at
                        ' 67.
                        Marshal.StructureToPtr(Me, structBlockPtr, True)
                        ' copy unsafe memory block into byte array
                        Marshal.Copy(structBlockPtr, byteStruct, 0, intStructLen)
                        ' free previously allocated unsafe memory block
                    Finally
                        Marshal.FreeHGlobal(structBlockPtr)
                    End Try
                    ResultString = ByteArrayToString(byteStruct)
                    Return ResultString
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a fresh QDBIStruct. The shared sQDBIInt that the caller uses to reach this
            ''' method is not filled.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim intStructLen As Integer
                    intStructLen = Marshal.SizeOf(Me)
                    ' As in the HP layout, a shorter str is first padded with spaces to 67
                    ' characters, the QDBI record length.
                    Dim structBlockPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intStructLen)))
                    ' Only the first 67 bytes are read, so anything past them in str is ignored.
                    FromString = CType(Marshal.PtrToStructure(structBlockPtr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(structBlockPtr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Works like the HP version, except that the blank fallback has the QDBI length, 67
            ''' spaces.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim intStructLen As Integer
                    intStructLen = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), intStructLen)
                    Else
                        Dim result As New StringBuilder
                        For Each by As Byte In byteArray
                            result.Append(Chr(by))
                        Next
                        Return result.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal [str] As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes([str])
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>BENMGT and structure>M_BEN_STATUS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

#End Region

        End Structure

#End Region

    End Structure
#End Region

#Region "M_DEPENDENT_CODE structure"

    Partial Public Structure M_DEPENDENT_CODE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The one-argument constructor sets this to a plain new Object. A value made with the
        ''' default constructor leaves it Nothing.
        ''' </summary>
        Public Tag As Object

        ''' <summary>
        ''' The one-argument constructor supplies an empty dictionary, while a default value holds
        ''' Nothing. Code that adds entries depends on which constructor made the value.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        ''' <summary>
        ''' Every newly built value starts False, because MyClass.New() resets it in the
        ''' one-argument constructor too.
        ''' </summary>
        Public IsDirty As Boolean

        Public BdcDist As String

        Public BdcRelation As String

        Public BdcName As String

        Public BdcNameAbbr As String

        ''' <summary>
        ''' The audit date is held as a DateTime, while the time is kept beside it as a separate
        ''' Integer.
        ''' </summary>
        Public BdcAuditDate As DateTime

        Public BdcAuditTime As Integer

        Public BdcAuditId As String

        Public BdcRfu As String

        ''' <summary>
        ''' These two are shared by all M_DEPENDENT_CODE values. Here they are only measured by
        ''' GetSize, which is why GetSize can be Shared and needs no instance.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Constructor used to initialize all local member variables in the structure
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal dummy As String)
            ' Structures cannot declare a parameterless constructor, so dummy is ignored and only
            ' selects this one. MyClass.New() first resets every field to its default before Tag
            ' and ExtraData are created.
            MyClass.New()
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#Region "Private type functions"
        'public MasterfileRetrieverInterface functions
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like M_BEN_STATUS, this trims and upper-cases the name before comparing it.
            ' "qdbi" or " QDBI" therefore returns the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then ' QDBI String
                Try
                    ' Marshal.SizeOf gives the marshaled length of this structure's QDBIStruct,
                    ' not its managed size, so the result is the record's byte length.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' GetSize failures are shown and rethrown like the others. The label text
                    ' differs by branch, so the message tells which size was being read.
                    MsgBox("Error in GetSizeQDBI.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else ' If DataFormatString = "QDBI" Then ' QDBI String
                Try
                    ' Any name other than "QDBI" once trimmed and upper-cased, including Nothing,
                    ' returns the HP record length.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>BENMGT and structure>M_DEPENDENT_CODE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If 'If DataFormatString = "QDBI" Then ' QDBI String
        End Function

#End Region

    End Structure
#End Region

End Class
