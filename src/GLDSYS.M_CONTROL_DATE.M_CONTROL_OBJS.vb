' Converts M_CONTROL_DATE records between their .NET fields and fixed-width text records in one of
' two layouts, chosen by a format name. "QDBI" selects the 41-character QDBIStruct layout, and any
' other name selects the 10-character HPStruct layout. AsString fills the matching shared layout
' instance from the public fields through QSSHPNET converters, marshals it to unmanaged memory and
' reads it back at one character per byte. FromString runs the reverse path and builds a fresh
' M_CONTROL_DATE. The two shared layout instances are the only state kept between calls, and each
' conversion overwrites them. M_CONTROL_OBJS carries the same standard properties, constructor and
' GetSize pattern for its own fields.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase


Partial Public Class GLDSYS
#Region "Structures"

    ''' <summary>
    ''' Implements IMasterfileRetriever by routing ObjectToString to AsString and StringToObject to
    ''' FromString, so both interface calls take the same format-name switch.
    ''' </summary>
    Public Structure M_CONTROL_DATE
        Implements IMasterfileRetriever

#Region "Std Properties"
        'Used to extend, add properties, etc.
        Public Tag As Object
        ''' <summary>
        ''' Only the one-argument constructor creates this dictionary, so a value made with the
        ''' default structure constructor has Nothing here and in Tag.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' FromString leaves this False on every record it returns.
        ''' </summary>
        Public IsDirty As Boolean
#End Region
        'Declare Variables
        Public DiNo As String
        ''' <summary>
        ''' Stored as two characters in the HP layout, but in the QDBI layout it is padded to four
        ''' and passed through VBStrToQDBIYear.
        ''' </summary>
        Public YrNo As String
        Public No As String
        Public DateStamp As Date
        Public AuditDate As Date
        ''' <summary>
        ''' The three Audit fields exist only in the QDBI layout, so an HP round trip returns them
        ''' as Nothing, Date.MinValue and 0.
        ''' </summary>
        Public AuditId As String
        Public AuditTime As Integer


        'Define Instance Of Structure.
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' Both layout instances are Shared, so every M_CONTROL_DATE value uses the same two
        ''' buffers. AsString and FromString overwrite them on each call, and GetSize measures them.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        'Constructor 
        Public Sub New(ByVal dummy As String)
            ' VB structures cannot declare a parameterless constructor, so the unread dummy
            ' argument is what lets this constructor run and create Tag and ExtraData.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        'MasterFile Methods
#Region "MasterFile Methods"
        ''' <summary>
        ''' The name is trimmed and upper-cased first, as AsString and FromString do, so "qdbi" or
        ''' " QDBI" also selects the QDBI size. Any other value gives the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            '/ <summary>
            '/Returns the Size of the Structure.
            '/ </summary>
            '/ <para>Size of structure is Data length, plus two bytes for every variable length field.</para>

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' SizeOf counts one byte per Char array element under the structure's ANSI
                    ' marshaling: 3+4+2+8+8+8+8 = 41.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The failure is shown in a message box and then rethrown inside an
                    ' ApplicationException, so callers still receive it; most handlers in this
                    ' file use the same pair.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Same count for HPStruct: 2+2+2+4 = 10.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            ' Trimming and upper-casing makes "qdbi " and "QDBI" choose the same branch, as
            ' GetSize and FromString also do.
            Dim dfs As String = Trim(UCase(DataFormatString))

            If dfs = "QDBI" Then
                Try

                    With sQDBIInt
                        'We Must Populate all  fields.
                        'Strings will be defaulted to space. Numerics will be defaulted to zero.
                        If DiNo IsNot Nothing Then
                            ' A Nothing DiNo goes through the same call as three spaces, so
                            ' missing and blank values give the same output. InflateString gets
                            ' width 3 and fill "0", and FromString deflates the result back to
                            ' width 2.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If YrNo IsNot Nothing Then
                            ' The year is padded to four before conversion with "XXXX"; FromString
                            ' reverses it with QDBIYearToVBStr and "XX".
                            .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If No IsNot Nothing Then
                            ' No is padded to three but converted at width 2, the length of
                            ' QDBIStruct.No.
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(3), 2)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(3), 2)
                        End If
                        ' Dates need no Nothing branch because Date is a value type; an unset one
                        ' is Date.MinValue and still goes through the converter.
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        If AuditId IsNot Nothing Then
                            ' Width 8 matches the 8-character AuditId array.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' AuditTime is converted with width 8 and 0 as the last argument, filling
                        ' the 8-character AuditTime array.
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                    End With

                    ' The return value is the marshaled text of the shared instance, 41 characters
                    ' for this layout.
                    Return sQDBIInt.AsString

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    ' Only four fields are filled here because HPStruct has no arrays for the
                    ' Audit fields.
                    With sHPInt
                        'We Must Populate all  fields.
                        'Strings will be defaulted to space. Numerics will be defaulted to zero.
                        If DiNo IsNot Nothing Then
                            ' Width 2 matches each of HPStruct's 2-character text arrays.
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If No IsNot Nothing Then
                            .No = QSSHPNET.VBStrToHPStr(No.PadRight(2), 2)
                        Else
                            .No = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' In this layout DateStamp goes through VBDateToCOMP into a 4-character
                        ' array, not VBDateToHPUnsignedNum into 8 as in QDBI.
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)

                    End With

                    ' The result here is 10 characters.
                    Return sHPInt.AsString

                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Returns a new record built only from str. This instance's fields are neither read nor
        ''' changed, so it can be called on any value, including a default one.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_CONTROL_DATE
            Try
                ' Passing Nothing to the one-argument constructor gives the result its own Tag and
                ' ExtraData.
                Dim tmpObj As New M_CONTROL_DATE(Nothing)
                Dim dfs As String = Trim(UCase(DataFormatString))

                If dfs = "QDBI" Then
                    ' The parsed layout replaces the shared instance, and each of its arrays is
                    ' then turned into a String for the QSSHPNET readers.
                    sQDBIInt = sQDBIInt.FromString(str)

                    ' DiNo is read from its three characters and deflated to width 2 with "0", the
                    ' reverse of the width-3 inflate in AsString.
                    tmpObj.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0")
                    tmpObj.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    tmpObj.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    tmpObj.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    tmpObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                    tmpObj.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                    ' The value from HPUnsignedNumToVar is assigned to an Integer field.
                    tmpObj.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime))
                Else
                    ' Only the first 10 characters of str are used in this branch.
                    sHPInt = sHPInt.FromString(str)

                    tmpObj.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    tmpObj.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    tmpObj.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    ' No Audit field is set in this branch, so the returned record keeps their
                    ' defaults.
                    tmpObj.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))

                End If

                Return tmpObj

            Catch ex As Exception
                ' Unlike the other handlers, this one shows no message box; it only wraps the
                ' error in an ApplicationException and rethrows it.
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                      & "message>" & ex.Message.ToString _
                      & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' obj is not read; the text always comes from this instance's own fields through AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject


            ' The returned M_CONTROL_DATE is boxed as IMasterfileRetriever, and because it is a
            ' structure the box is a separate copy.
            Return FromString(str, DataFormatString)

        End Function


#End Region

        ''' <summary>
        ''' Sequential layout of four fixed Char arrays whose declaration order sets the character
        ''' positions in the 10-character record: DiNo 0-1, YrNo 2-3, No 4-5 and DateStamp 6-9.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char

            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteOut(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrOut As IntPtr 'Create Pointer to Structure in managed memory

                    ' The Finally block frees this memory even when StructureToPtr or Copy throws.
                    ptrOut = Marshal.AllocHGlobal(iSize) 'Allocate Unmanaged Memory
                    Try
                        ' Each Char array is written as ANSI bytes at its sequential offset, so
                        ' the 10 bytes mirror the field order.
                        Marshal.StructureToPtr(Me, ptrOut, True) 'Put structure into newly allocated memory
                        Marshal.Copy(ptrOut, byteOut, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptrOut)
                    End Try

                    ' Each byte becomes one character through Chr, so 10 bytes give a 10-character
                    ' string.
                    Return ByteArrayToString(byteOut)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Reads Marshal.SizeOf(Me), 10 bytes, from the start of str at one ANSI byte per
            ''' character. A shorter str is first padded with spaces to 10 characters, and
            ''' characters after the tenth are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As hpstruct
                Dim tmpStruct As M_CONTROL_DATE.HPStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ptrIn As IntPtr 'Create pointer to array in managed memory

                    ' StringToHGlobalAnsi copies one ANSI byte per character plus a terminating
                    ' null. Padding to iSize puts at least 10 bytes before that null; for example
                    ' "0124" becomes "0124" followed by six spaces.
                    ptrIn = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize))) 'Allocate memory copy byte array to that memory.
                    ' PtrToStructure builds a boxed HPStruct whose arrays are read from the first
                    ' 10 bytes.
                    Dim inObj As Object = Marshal.PtrToStructure(ptrIn, Me.GetType)
                    tmpStruct = If(inObj Is Nothing, New HPStruct, CType(inObj, HPStruct)) 'PtrToStructure returns an object, and inObject can not have a NULL value.  
                    'So, if NULL is returned, then create a new instance and return that.  This will then set inObj to a non-null value.  Now, 
                    'you can cast the iObj into the desired type.

                    Marshal.FreeHGlobal(ptrIn) 'Free the ALLOCATED memory.
                    Return tmpStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' iSize is used only for the Nothing case below.
                    Dim iSize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array yields iSize spaces, 10 for this layout.
                        Return New String(Space(1), iSize)
                    Else
                        Dim SB As New StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr maps bytes 0-127 directly and bytes 128-255 through the current
                            ' ANSI code page, so each byte gives exactly one character.
                            SB.Append(Chr(b))
                        Next
                        Return SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Used to take a string and convert it to a byte array
                Try

                    Dim U16LE As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding writes two little-endian bytes per character, so the output
                    ' is twice the string's length, unlike the one-byte-per-character ANSI path
                    ' that FromString uses.
                    Return U16LE.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                       & "message>" & ex.Message.ToString _
                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' Sequential layout of seven fixed Char arrays in a 41-character record: DiNo 0-2, YrNo
        ''' 3-6, No 7-8, DateStamp 9-16, AuditDate 17-24, AuditId 25-32 and AuditTime 33-40.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            Friend Function AsString() As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim byteOut(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrOut As IntPtr 'Create Pointer to Structure in managed memory

                    ' The Finally block frees this memory on every path, as in HPStruct.AsString.
                    ptrOut = Marshal.AllocHGlobal(iSize) 'Allocate Unmanaged Memory
                    Try
                        Marshal.StructureToPtr(Me, ptrOut, True) 'Put structure into newly allocated memory
                        Marshal.Copy(ptrOut, byteOut, 0, iSize)
                    Finally
                        Marshal.FreeHGlobal(ptrOut)
                    End Try

                    ' Returns 41 characters, one per marshaled byte.
                    Return ByteArrayToString(byteOut)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Same as HPStruct.FromString with a 41-byte read, so a shorter str is padded with
            ''' spaces to 41 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As qdbistruct
                Dim tmpStruct As M_CONTROL_DATE.QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    Dim ptrIn As IntPtr 'Create pointer to array in managed memory

                    ' Padding to 41 puts the terminating null past the last field, so all 41 bytes
                    ' come from str or from added spaces.
                    ptrIn = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize))) 'Allocate memory copy byte array to that memory.
                    ' Each of the seven arrays in the boxed QDBIStruct is filled from its slice of
                    ' the 41 bytes.
                    Dim inObj As Object = Marshal.PtrToStructure(ptrIn, Me.GetType)
                    tmpStruct = If(inObj Is Nothing, New QDBIStruct, CType(inObj, QDBIStruct)) 'PtrToStructure returns an object, and inObject can not have a NULL value.  
                    'So, if NULL is returned, then create a new instance and return that.  This will then set inObj to a non-null value.  Now, 
                    'you can cast the iObj into the desired type.

                    Marshal.FreeHGlobal(ptrIn) 'Free the ALLOCATED memory.
                    Return tmpStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)

                End Try


            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array yields 41 spaces for this layout.
                        Return New String(Space(1), iSize)
                    Else
                        Dim SB As New StringBuilder
                        For Each b As Byte In byteArray
                            SB.Append(Chr(b))
                        Next
                        Return SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                        & "message>" & ex.Message.ToString _
                        & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)

                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                'Used to take a string and convert it to a byte array
                Try

                    Dim U16LE As New System.Text.UnicodeEncoding
                    ' Same UTF-16 little-endian encoding as HPStruct.StringToByteArray, two bytes
                    ' per character.
                    Return U16LE.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                       & "message>" & ex.Message.ToString _
                       & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>M_CONTROL_DATE.  " _
                         & "message>" & ex.Message.ToString _
                         & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
    End Structure


    Partial Public Structure M_CONTROL_OBJS
        Implements IMasterfileRetriever

#Region "Std Properties"
        'Used to extend, add properties, etc.
        Public Tag As Object
        ''' <summary>
        ''' As in M_CONTROL_DATE, only the one-argument constructor creates this dictionary; a
        ''' default value has Nothing here and in Tag.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#End Region

        Public GlobjDiNo As String
        Public GlobjYrNo As String
        ''' <summary>
        ''' The Globj text fields are plain Strings with no width limit here; any fixed width would
        ''' come only from a layout conversion.
        ''' </summary>
        Public GlobjFundType As String
        Public GlobjObjectAlias As String
        Public GlobjObjectValue As String
        Public Filler As String
        ''' <summary>
        ''' Date fields default to Date.MinValue when unset, because Date is a value type.
        ''' </summary>
        Public GlobjAuditDate As Date
        Public GlobjAuditId As String
        ''' <summary>
        ''' An Integer field, so an unset value is 0.
        ''' </summary>
        Public GlobjAuditTime As Integer

        'Define Instance Of Structure.
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared layout instances are the ones GetSize measures; they are separate from
        ''' those of M_CONTROL_DATE, even though the names match.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

        'Constructor 
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ' Same dummy-argument pattern as M_CONTROL_DATE, since a structure cannot declare its
            ' own parameterless constructor.
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Uses the same trimmed, upper-cased match on "QDBI" as M_CONTROL_DATE.GetSize, so any
        ''' other name returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            '/ <summary>
            '/Returns the Size of the Structure.
            '/ </summary>
            '/ <para>Size of structure is Data length, plus two bytes for every variable length field.</para>

            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns the marshaled byte count of this structure's shared QDBI layout
                    ' instance.
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box names M_CONTROL_OBJS so the error can be told apart from the
                    ' matching M_CONTROL_DATE handler.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_CONTROL_OBJS.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>M_CONTROL_OBJS.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Any format name other than "QDBI", after trimming and upper-casing, returns
                    ' the size of the shared HP layout instance.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>M_CONTROL_OBJS.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>M_CONTROL_OBJS.  " _
                          & "message>" & ex.Message.ToString _
                          & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure
#End Region
End Class
