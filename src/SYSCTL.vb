' Converts a D_ACC_MODULE record between its public fields and a fixed-width character string, in
' one of two column layouts chosen by a format name. The name "QDBI", after trimming and
' upper-casing, picks the QDBI layout, and any other value picks the HP3000 binary layout.
' AsString copies the fields into a layout instance, padding each one to its column width, and
' marshals that instance to a string. FromString does the reverse: it fills a layout instance from
' the string and copies its columns into a new record. The two layout instances are Shared, so
' every record and every call reads and overwrites the same pair, and every failure shows a
' message box before it is rethrown as an ApplicationException.
Imports Microsoft.VisualBasic
Imports System
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

#Region "Structures"

    Partial Public Structure D_ACC_MODULE
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Variables"

        ''' <summary>
        ''' Tag, ExtraData and IsDirty go along with the record, but neither layout writes or reads
        ''' them, so they are lost in an AsString then FromString round trip.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        ''' <summary>
        ''' CmiClassId, CmiModId and Pic have columns only in the HP layout, and Filler has a column
        ''' only in the QDBI layout.
        ''' </summary>
        Public CmiClassId As String
        Public CmiModId As String
        Public ClassId As String
        Public MiAppId As String
        Public MiModId As String
        Public AuditId As String
        ''' <summary>
        ''' The HP layout stores AuditDate and AuditTime as 4-wide COMP columns, and the QDBI layout
        ''' stores them as 8-wide unsigned numbers; AuditTime is converted with 8 digits and 0
        ''' decimals.
        ''' </summary>
        Public AuditDate As DateTime
        Public AuditTime As Integer
        Public ModOption As String
        Public EnabledFlag As String
        Public AccessFlag As String
        Public Pic As String
        Public Filler As String

        ''' <summary>
        ''' Every record shares one instance of each layout. AsString overwrites it field by field
        ''' before marshaling, and FromString replaces it with the parsed string, so after any call
        ''' it holds the last record handled.
        ''' </summary>
        Private Shared sHPInt As HPStruct
        Private Shared sQDBIInt As QDBIStruct

#End Region

#Region "Constructor"

        ''' <summary>
        ''' The argument is never read. Calling New D_ACC_MODULE() instead leaves Tag and ExtraData
        ''' as Nothing, which is also what records built by FromString get.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        ''' Returns the marshaled byte size of the shared layout that the format name selects. The
        ''' declared column widths add up to 216 for the HP layout and 166 for the QDBI layout, and
        ''' for the HP layout this size is also the length of the string AsString returns.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' Like AsString and FromString, this match trims and upper-cases first, so "qdbi" or
            ' " QDBI" returns the QDBI size here as well.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                'QDBI format default
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' The message box appears before the rethrow. The new ApplicationException
                    ' carries the original message and stack trace only as text, not the original
                    ' exception object.
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                'HP3000 binary format
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Fills the shared layout for the chosen format from this record and returns the marshaled
        ''' string. Each text field is right-padded to its column width, or set to all spaces when
        ''' it is Nothing; for example, ClassId "ABC" becomes "ABC" plus 27 spaces before
        ''' VBStrToHPStr receives it with width 30.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            ' The same trim and upper-case match as GetSize and FromString, so the same format
            ' name always picks the same layout in all three methods.
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"

                    'QDBI format default
                    Try

                        With sQDBIInt

                            If Not ClassId Is Nothing Then
                                ' PadRight never shortens a string, so a value longer than its
                                ' column reaches VBStrToHPStr at full length, along with the
                                ' width.
                                .ClassId = QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30)
                            Else
                                .ClassId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not MiAppId Is Nothing Then
                                .MiAppId = QSSHPNET.VBStrToHPStr(MiAppId.PadRight(16), 16)
                            Else
                                .MiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If

                            If Not MiModId Is Nothing Then
                                .MiModId = QSSHPNET.VBStrToHPStr(MiModId.PadRight(16), 16)
                            Else
                                .MiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If

                            If Not AuditId Is Nothing Then
                                ' AuditId gets 8 columns in this layout but only 4 in the HP
                                ' branch below.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If

                            ' The date and time go through the unsigned-number converters here,
                            ' and FromString's QDBI branch reads them back with the matching
                            ' HPUnsignedNum converters.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)

                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)

                            If Not ModOption Is Nothing Then
                                .ModOption = QSSHPNET.VBStrToHPStr(ModOption.PadRight(60), 60)
                            Else
                                .ModOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If

                            If Not EnabledFlag Is Nothing Then
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not AccessFlag Is Nothing Then
                                .AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
                            Else
                                .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            ' This branch writes only the QDBI columns: Filler is written, while
                            ' CmiClassId, CmiModId and Pic are not.
                            If Not Filler Is Nothing Then
                                .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(18), 18)
                            Else
                                .Filler = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If


                        End With
                        ' The string comes from the QDBI layout's own AsString, so its width and
                        ' character mapping follow that layout's marshaling.
                        Return sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

                Case Else

                    'HP3000 binary format
                    Try


                        ' All twelve HP columns are written, including CmiClassId, CmiModId and
                        ' Pic; Filler has no column here.
                        With sHPInt

                            If Not CmiClassId Is Nothing Then
                                .CmiClassId = QSSHPNET.VBStrToHPStr(CmiClassId.PadRight(30), 30)
                            Else
                                .CmiClassId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not CmiModId Is Nothing Then
                                .CmiModId = QSSHPNET.VBStrToHPStr(CmiModId.PadRight(32), 32)
                            Else
                                .CmiModId = QSSHPNET.VBStrToHPStr(Space(32), 32)
                            End If

                            If Not ClassId Is Nothing Then
                                .ClassId = QSSHPNET.VBStrToHPStr(ClassId.PadRight(30), 30)
                            Else
                                .ClassId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                            End If

                            If Not MiAppId Is Nothing Then
                                .MiAppId = QSSHPNET.VBStrToHPStr(MiAppId.PadRight(16), 16)
                            Else
                                .MiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If

                            If Not MiModId Is Nothing Then
                                .MiModId = QSSHPNET.VBStrToHPStr(MiModId.PadRight(16), 16)
                            Else
                                .MiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                            End If

                            If Not AuditId Is Nothing Then
                                ' Only 4 columns for AuditId in this layout, so a value longer
                                ' than 4 is passed to VBStrToHPStr unpadded.
                                .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If

                            ' COMP converters are used here, and FromString's HP branch decodes
                            ' with COMPToVBDate and COMPToVar.
                            .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)

                            .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)

                            If Not ModOption Is Nothing Then
                                .ModOption = QSSHPNET.VBStrToHPStr(ModOption.PadRight(60), 60)
                            Else
                                .ModOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
                            End If

                            If Not EnabledFlag Is Nothing Then
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                            Else
                                .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not AccessFlag Is Nothing Then
                                .AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
                            Else
                                .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If

                            If Not Pic Is Nothing Then
                                .Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
                            Else
                                .Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
                            End If

                        End With
                        ' HPStruct.AsString returns one character per marshaled byte. If it fails,
                        ' it shows its own message box and throws, and the Catch below then shows
                        ' a second box and wraps the message again.
                        Return sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New System.ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try

            End Select

        End Function

        ''' <summary>
        ''' Parses str in the chosen layout into a new record and leaves this instance unchanged.
        ''' The result comes from the parameterless constructor, so Tag and ExtraData are Nothing
        ''' and IsDirty is False.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACC_MODULE
            Try

                Dim tmp As New D_ACC_MODULE()

                ' A format name that isn't "QDBI" after trimming and upper-casing is read with the
                ' HP layout.
                Select Case Trim(UCase(DataFormatString))

                    Case "QDBI"

                        'QDBI format default

                        sQDBIInt = sQDBIInt.FromString(str)

                        ' The QDBI layout has no Cmi columns, so CmiClassId is filled from the
                        ' ClassId column and CmiModId from the MiModId column. Pic stays Nothing
                        ' in this branch.
                        tmp.CmiClassId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ClassId))
                        tmp.CmiModId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiModId))
                        tmp.ClassId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ClassId))
                        tmp.MiAppId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiAppId))
                        tmp.MiModId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MiModId))
                        tmp.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' AuditDate and AuditTime are decoded from their 8-wide unsigned-number
                        ' columns, with AuditTime read at 0 decimals to match how AsString wrote
                        ' it.
                        tmp.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        tmp.AuditTime = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        tmp.ModOption = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ModOption))
                        tmp.EnabledFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
                        tmp.AccessFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AccessFlag))
                        tmp.Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))

                    ' The parsed HP layout replaces the shared sHPInt, so the next AsString call
                    ' starts from these columns until it overwrites them.
                    Case Else

                        'HP3000 binary format

                        sHPInt = sHPInt.FromString(str)

                        ' Each column's Char array becomes a String and passes through
                        ' HPStrToVBStr. Filler stays Nothing because the HP layout has no such
                        ' column.
                        tmp.CmiClassId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmiClassId))
                        tmp.CmiModId = QSSHPNET.HPStrToVBStr(New String(sHPInt.CmiModId))
                        tmp.ClassId = QSSHPNET.HPStrToVBStr(New String(sHPInt.ClassId))
                        tmp.MiAppId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiAppId))
                        tmp.MiModId = QSSHPNET.HPStrToVBStr(New String(sHPInt.MiModId))
                        tmp.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' AuditDate and AuditTime are decoded from their 4-wide COMP columns.
                        tmp.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        tmp.AuditTime = QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0)
                        tmp.ModOption = QSSHPNET.HPStrToVBStr(New String(sHPInt.ModOption))
                        tmp.EnabledFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.EnabledFlag))
                        tmp.AccessFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.AccessFlag))
                        tmp.Pic = QSSHPNET.HPStrToVBStr(New String(sHPInt.Pic))

                End Select

                Return tmp

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read, so the string always comes from this instance; call it on
        ''' the record you want serialized.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface, and like FromString it leaves this
        ''' instance unchanged.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#End Region

#Region "HPStructure"

        ''' <summary>
        ''' Sequential layout in which each ByValArray size fixes a column's width and the
        ''' declaration order fixes the columns' order. Resizing or moving a field shifts every
        ''' offset after it and changes what GetSize reports.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Private Structure HPStruct

            ''' <summary>
            ''' Each SizeConst here must match the width that D_ACC_MODULE.AsString pads the same
            ''' field to, such as 30 for CmiClassId and 32 for CmiModId.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend CmiClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=32)> _
            Friend CmiModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend ClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend MiAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend MiModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend ModOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18)> _
            Friend Pic() As Char

            ''' <summary>
            ''' Marshals this value into a temporary unmanaged buffer, copies the bytes into a
            ''' managed array, and maps each byte to one character. D_ACC_MODULE.AsString sets every
            ''' column before calling this.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim objSize As Integer

                    objSize = Marshal.SizeOf(Me)

                    ' The array's upper bound is SizeOf - 1, so it holds exactly the objSize bytes
                    ' that Marshal.Copy transfers.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As [Byte]

                    Dim buff As IntPtr
                    buff = Marshal.AllocHGlobal(objSize)

                    Try
                        Marshal.StructureToPtr(Me, buff, True)
                        Marshal.Copy(buff, byteArray, 0, objSize)
                    Finally
                        ' The buffer is freed in Finally, so it is released even if StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(buff)
                    End Try

                    'now convert to a  string
                    AsString = ByteArrayToString(byteArray)
                    Return AsString
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new HPStruct read from str. Me supplies only the size and the type, and
            ''' the caller stores the result.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim objSize As Integer

                    objSize = Marshal.SizeOf(Me)

                    Dim buff As IntPtr
                    ' A shorter str is first padded with spaces to the full layout width, because
                    ' PtrToStructure reads that many bytes from the copied buffer.
                    buff = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))

                    ' PtrToStructure reads objSize bytes, so a str longer than the layout is cut
                    ' off at that width. StringToHGlobalAnsi encodes with the system ANSI code
                    ' page.
                    Dim result As HPStruct = DirectCast(Marshal.PtrToStructure(buff, Me.GetType), HPStruct)

                    ' Freed only after PtrToStructure has copied the columns into managed Char
                    ' arrays, which the result keeps.
                    Marshal.FreeHGlobal(buff)

                    Return result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Turns each byte into one character with Chr, so an n-byte array gives an n-character
            ''' string. Chr maps byte values above 127 through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As [String]

                Try

                    Dim objSize As Integer

                    ' objSize is taken from the shared HP layout and is used only in the Nothing
                    ' case, which returns that many spaces.
                    objSize = Marshal.SizeOf(sHPInt)
                    'check size - if it is null, then create a string of spaces the same length as the passed object structure
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), objSize)

                    Dim sb As New System.Text.StringBuilder

                    ' Bytes are appended in order, so character k of the result is byte k of the
                    ' record and column offsets are the same in both.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes with UTF-16 little-endian, two bytes per character, so "AB" gives 65, 0, 66,
            ''' 0. This is not the inverse of ByteArrayToString's one-character-per-byte mapping.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_MODULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

#End Region

#Region "QDBIStructure"

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' QDBI columns in declared order. Unlike HPStruct, there are no Cmi columns, AuditId,
            ''' AuditDate and AuditTime are 8 wide instead of 4, and the last 18 columns are Filler
            ''' rather than Pic, for a total declared width of 166.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend ClassId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend MiAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> _
            Friend MiModId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend AuditTime() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=60)> _
            Friend ModOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> _
            Friend AccessFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18)> _
            Friend Filler() As Char

        End Structure

#End Region

    End Structure

#End Region

End Class
