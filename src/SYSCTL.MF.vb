' Converts task and settings records between .NET structures and fixed-length strings in two
' record layouts, chosen by a format name: "QDBI" or anything else. For D_TASK, AsString copies
' the public fields into one of two shared layout structures, padding each text field to its fixed
' width, and then has that structure serialize itself. FromString goes the other way: it fills the
' shared structure from the string and copies its fields into a new D_TASK. QDBIStruct serializes
' by marshalling itself to unmanaged memory and turning each byte into one character. The two
' shared structures are overwritten on every call, so all D_TASK values share that state.
#If UsingTELTANORNet = True Then
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class SYSCTL

#Region "Variables and Consts"
#End Region

#Region "Types, Structures, Enums"

    Partial Public Structure D_SETTINGS
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Gets the raw bytes of the structure's marshalled layout. The structure is written to
            ''' a new unmanaged block of exactly Marshal.SizeOf bytes, copied back into a managed
            ''' array of the same size, and then each byte becomes one character. The returned
            ''' string's length therefore equals the record size.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim S As Integer
                    Dim B() As Byte
                    Dim PTR As IntPtr

                    S = Marshal.SizeOf(Me)
                    ReDim B(Marshal.SizeOf(Me) - 1)

                    PTR = Marshal.AllocHGlobal(S)
                    Try
                        Marshal.StructureToPtr(Me, PTR, True)
                        Marshal.Copy(PTR, B, 0, S)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(PTR)
                    End Try

                    Return ByteArrayToString(B)
                Catch ex As Exception
                    ' The error is shown to the user first and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as InnerException, so callers
                    ' only get it as text. The other methods follow the same pattern.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' The string becomes one ANSI byte per character, and the structure is read from those
            ''' bytes. A shorter string is first padded with spaces to the record length that
            ''' AsString produces for this layout, so the fields still line up.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim S As Integer
                    S = Marshal.SizeOf(Me)
                    Dim PTR As IntPtr
                    ' A string longer than the record is not cut here. PtrToStructure reads only
                    ' the first S bytes of the ANSI copy, so any characters beyond the record
                    ' length are ignored.
                    PTR = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(S)))
                    ' Me supplies only the layout type. The parsed record is returned as a new
                    ' value and Me is left unchanged, which is why callers must assign the result
                    ' back.
                    Dim temp As QDBIStruct = CType(Marshal.PtrToStructure(PTR, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(PTR)

                    Return temp
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character with that code through VB Chr; for example, bytes
            ''' 65, 66, 67 give "ABC". Bytes above 127 go through the current ANSI code page, as
            ''' does the ANSI conversion in FromString. A Nothing array gives a string of spaces as
            ''' long as the sQDBIInt record instead.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim temp As String
                    Dim S As Integer
                    S = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        temp = New String(CChar(Space(1)), S)
                        Return temp
                    End If

                    Dim sb As New System.Text.StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Microsoft.VisualBasic.Chr(b))
                    Next b

                    Return sb.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString _
                                                & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character. Its output is twice the string's length
            ''' and does not reverse the one-byte-per-character mapping of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.UnicodeEncoding = New System.Text.UnicodeEncoding

                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_SETTINGS.  message>" & ex.Message.ToString _
                                                & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function


        End Structure

    End Structure


    Partial Public Structure D_TASK
        Implements IMasterfileRetriever

        '  01 D-TASK.
        '74206
        '  05 TI-APP-ID.            PIC X(16).
        '  05 TI-MOD-ID.            PIC X(16).
        '  05 TI-TASK-ID.           PIC X(16).
        '  05 AUDIT-DATE.
        '    10 AUDIT-ID.           PIC X(08).
        '    10 AUDIT-NUM-DATE.     PIC 9(08)  COMP.
        '    10 AUDIT-NUM-TIME.     PIC 9(08)  COMP.
        '  05 TASK-FIELDS.
        '    10 TASK-DESCRIPTION.   PIC X(60).
        '    10 TASK-ABBREVIATION.  PIC X(08).
        '    10 TASK-OPTION-STRING. PIC X(60).
        '    10 ENABLED-FLAG.       PIC X.
        '    10 ACCESS-SECURITY-SET.
        '      15 ACCESS-SECURITY-FLAG OCCURS 1
        '                       PIC X.
        '    10 FILLER.            PIC X(18).
        '  05 RFU-50.              PIC X(50).

        Public Tag As Object
        ''' <summary>
        ''' Extra values kept alongside the record. AsString never writes them and FromString never
        ''' fills them; FromString only gives the result an empty dictionary.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        ''' <summary>
        ''' Not set by any code here. A record built by FromString comes back with IsDirty False.
        ''' </summary>
        Public IsDirty As Boolean
        Public TiAppId As String
        Public TiModId As String
        Public TiTaskId As String
        ''' <summary>
        ''' AppId, MiAppId and MiModId exist only in the non-QDBI layout. When reading a QDBI string
        ''' they are copied from TiAppId, TiAppId and TiModId.
        ''' </summary>
        Public AppId As String
        Public MiAppId As String
        Public MiModId As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer
        Public Desc As String
        Public Abbr As String
        Public TaskOption As String
        Public EnabledFlag As String
        Public AccessFlag As String
        ''' <summary>
        ''' Pic and Rfu50 are written only to the non-QDBI layout, and Filler only to the QDBI
        ''' layout.
        ''' </summary>
        Public Pic As String
        Public Rfu50 As String
        Public Filler As String

        ''' <summary>
        ''' Shared scratch records, one per layout, reused by every D_TASK. Each AsString or
        ''' FromString call overwrites their fields, so nothing from one record survives into the
        ''' next call's output except through these assignments.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A structure cannot declare a parameterless Sub New, so the argument is ignored. A D_TASK
        ''' made with the default value instead has Tag and ExtraData set to Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' The name is trimmed and upper-cased first, as in AsString and FromString, so " qdbi"
        ''' returns the QDBI size here just as those methods treat it as QDBI.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Any name other than QDBI, including an empty one, gets the size of the non-QDBI
            ' layout, matching how AsString and FromString choose their branch.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Serializes this record into the layout named by DataFormatString. It fills the matching
        ''' shared structure field by field and returns that structure's string form.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim FmtStr As String
            FmtStr = Trim(UCase(DataFormatString))

            If FmtStr = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field is right-padded with spaces to its fixed width before
                        ' conversion, and a Nothing field becomes all spaces. For example, Desc
                        ' "Abc" becomes "Abc" followed by 57 spaces, and a Nothing AuditId becomes
                        ' 8 spaces.
                        If TiAppId IsNot Nothing Then .TiAppId = VBStrToHPStr(TiAppId.PadRight(16), 16) Else .TiAppId = VBStrToHPStr(Space(16), 16)
                        If TiModId IsNot Nothing Then .TiModId = VBStrToHPStr(TiModId.PadRight(16), 16) Else .TiModId = VBStrToHPStr(Space(16), 16)
                        If TiTaskId IsNot Nothing Then .TiTaskId = VBStrToHPStr(TiTaskId.PadRight(16), 16) Else .TiTaskId = VBStrToHPStr(Space(16), 16)
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8) Else .AuditId = VBStrToHPStr(Space(8), 8)
                        ' The date and time go through the QDBI numeric helpers. FromString
                        ' decodes them with the matching HPUnsignedNum helpers.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)
                        If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(60), 60) Else .Desc = VBStrToHPStr(Space(60), 60)
                        If Abbr IsNot Nothing Then .Abbr = VBStrToHPStr(Abbr.PadRight(8), 8) Else .Abbr = VBStrToHPStr(Space(8), 8)
                        If TaskOption IsNot Nothing Then .TaskOption = VBStrToHPStr(TaskOption.PadRight(60), 60) Else .TaskOption = VBStrToHPStr(Space(60), 60)
                        If EnabledFlag IsNot Nothing Then .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) Else .EnabledFlag = VBStrToHPStr(Space(1), 1)
                        If AccessFlag IsNot Nothing Then .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) Else .AccessFlag = VBStrToHPStr(Space(1), 1)
                        If Filler IsNot Nothing Then .Filler = VBStrToHPStr(Filler.PadRight(18), 18) Else .Filler = VBStrToHPStr(Space(18), 18)
                    End With

                    ' The QDBI layout has no AppId, MiAppId, MiModId, Pic or Rfu50, so those
                    ' values do not appear in a QDBI string.
                    Return sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If TiAppId IsNot Nothing Then .TiAppId = VBStrToHPStr(TiAppId.PadRight(16), 16) Else .TiAppId = VBStrToHPStr(Space(16), 16)
                        If TiModId IsNot Nothing Then .TiModId = VBStrToHPStr(TiModId.PadRight(16), 16) Else .TiModId = VBStrToHPStr(Space(16), 16)
                        If TiTaskId IsNot Nothing Then .TiTaskId = VBStrToHPStr(TiTaskId.PadRight(16), 16) Else .TiTaskId = VBStrToHPStr(Space(16), 16)
                        If AppId IsNot Nothing Then .AppId = VBStrToHPStr(AppId.PadRight(16), 16) Else .AppId = VBStrToHPStr(Space(16), 16)
                        If MiAppId IsNot Nothing Then .MiAppId = VBStrToHPStr(MiAppId.PadRight(16), 16) Else .MiAppId = VBStrToHPStr(Space(16), 16)
                        If MiModId IsNot Nothing Then .MiModId = VBStrToHPStr(MiModId.PadRight(16), 16) Else .MiModId = VBStrToHPStr(Space(16), 16)
                        ' In this layout AuditId is padded to 4 characters, not the 8 used in the
                        ' QDBI branch.
                        If AuditId IsNot Nothing Then .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4) Else .AuditId = VBStrToHPStr(Space(4), 4)
                        ' The date and time use the COMP helpers here. FromString reads them back
                        ' with COMPToVBDate and COMPToVar, so the two branches must stay paired.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)
                        If Desc IsNot Nothing Then .Desc = VBStrToHPStr(Desc.PadRight(60), 60) Else .Desc = VBStrToHPStr(Space(60), 60)
                        If Abbr IsNot Nothing Then .Abbr = VBStrToHPStr(Abbr.PadRight(8), 8) Else .Abbr = VBStrToHPStr(Space(8), 8)
                        If TaskOption IsNot Nothing Then .TaskOption = VBStrToHPStr(TaskOption.PadRight(60), 60) Else .TaskOption = VBStrToHPStr(Space(60), 60)
                        If EnabledFlag IsNot Nothing Then .EnabledFlag = VBStrToHPStr(EnabledFlag.PadRight(1), 1) Else .EnabledFlag = VBStrToHPStr(Space(1), 1)
                        If AccessFlag IsNot Nothing Then .AccessFlag = VBStrToHPStr(AccessFlag.PadRight(1), 1) Else .AccessFlag = VBStrToHPStr(Space(1), 1)
                        If Pic IsNot Nothing Then .Pic = VBStrToHPStr(Pic.PadRight(18), 18) Else .Pic = VBStrToHPStr(Space(18), 18)
                        If Rfu50 IsNot Nothing Then .Rfu50 = VBStrToHPStr(Rfu50.PadRight(50), 50) Else .Rfu50 = VBStrToHPStr(Space(50), 50)
                    End With

                    ' The string form comes from the shared structure just filled, so the
                    ' assignments above must finish before this call.
                    Return sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_TASK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_TASK
            Try
                ' A new record is built rather than changing Me. Its Tag and ExtraData are freshly
                ' created, and fields absent from the chosen layout stay Nothing.
                Dim Temp As New D_TASK(Nothing)
                Dim FmtStr As String
                FmtStr = Trim(UCase(DataFormatString))

                If FmtStr = "QDBI" Then
                    ' The result is assigned back because QDBIStruct.FromString returns a new
                    ' value. The shared record then holds the parsed fields that the lines below
                    ' read.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With Temp
                        .TiAppId = HPStrToVBStr(New String(sQDBIInt.TiAppId))
                        .TiModId = HPStrToVBStr(New String(sQDBIInt.TiModId))
                        .TiTaskId = HPStrToVBStr(New String(sQDBIInt.TiTaskId))
                        ' These three fields are not in the QDBI record, so they reuse the task
                        ' identifiers. For example, a QDBI string with TiAppId "APP" yields AppId
                        ' and MiAppId both "APP".
                        .AppId = HPStrToVBStr(New String(sQDBIInt.TiAppId))
                        .MiAppId = HPStrToVBStr(New String(sQDBIInt.TiAppId))
                        .MiModId = HPStrToVBStr(New String(sQDBIInt.TiModId))
                        .AuditId = HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' The numeric fields are decoded with the helpers that mirror the QDBI
                        ' encoding in AsString.
                        .AuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        .AuditTime = HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0)
                        .Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                        .Abbr = HPStrToVBStr(New String(sQDBIInt.Abbr))
                        .TaskOption = HPStrToVBStr(New String(sQDBIInt.TaskOption))
                        .EnabledFlag = HPStrToVBStr(New String(sQDBIInt.EnabledFlag))
                        .AccessFlag = HPStrToVBStr(New String(sQDBIInt.AccessFlag))
                        .Filler = HPStrToVBStr(New String(sQDBIInt.Filler))
                    End With
                Else
                    ' The non-QDBI branch relies on the same assign-back rule for the shared
                    ' record.
                    sHPInt = sHPInt.FromString(str)
                    With Temp
                        .TiAppId = HPStrToVBStr(New String(sHPInt.TiAppId))
                        .TiModId = HPStrToVBStr(New String(sHPInt.TiModId))
                        .TiTaskId = HPStrToVBStr(New String(sHPInt.TiTaskId))
                        .AppId = HPStrToVBStr(New String(sHPInt.AppId))
                        .MiAppId = HPStrToVBStr(New String(sHPInt.MiAppId))
                        .MiModId = HPStrToVBStr(New String(sHPInt.MiModId))
                        .AuditId = HPStrToVBStr(New String(sHPInt.AuditId))
                        ' COMPToVBDate and COMPToVar reverse VBDateToCOMP and VarToCOMP from
                        ' AsString.
                        .AuditDate = COMPToVBDate(New String(sHPInt.AuditDate))
                        .AuditTime = COMPToVar(New String(sHPInt.AuditTime), 0)
                        .Desc = HPStrToVBStr(New String(sHPInt.Desc))
                        .Abbr = HPStrToVBStr(New String(sHPInt.Abbr))
                        .TaskOption = HPStrToVBStr(New String(sHPInt.TaskOption))
                        .EnabledFlag = HPStrToVBStr(New String(sHPInt.EnabledFlag))
                        .AccessFlag = HPStrToVBStr(New String(sHPInt.AccessFlag))
                        .Pic = HPStrToVBStr(New String(sHPInt.Pic))
                        .Rfu50 = HPStrToVBStr(New String(sHPInt.Rfu50))
                    End With
                End If

                ' Returns the new record. The instance FromString was called on is not modified.
                Return Temp
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_TASK." & "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored, and the record serialized is always Me.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the parsed D_TASK boxed as IMasterfileRetriever. Callers must unbox it to get
        ''' the fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure

#End Region

End Class

#End If
