' Converts one record between its public string and date fields and fixed-width text in one of two
' layouts, chosen by the data format string. "QDBI" selects one layout, and every other value,
' including blank text, selects the other. AsString copies the public fields into the matching
' layout buffer (sQDBIInt or sHPInt) and returns that buffer's text. FromString parses text into
' the same buffer and copies it out into a new record. GetSize reports the byte length of the
' chosen layout, and the IMasterfileRetriever methods at the end route to AsString and FromString.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class RETSYS

    Partial Public Structure M_PERS_SC_TYPE
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Returns the unmanaged byte size of the layout structure held in sQDBIInt or sHPInt.
        ''' Marshal.SizeOf depends only on that structure's type, so the values stored in the buffer
        ''' never change the result. Because this Shared method reads both buffers, they are shared
        ''' members, and every instance's AsString and FromString write the same two buffers.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' This test trims and upper-cases the format first, as AsString and FromString do, so
            ' values such as "qdbi" or " QDBI" get the QDBI size as well.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    ' Each failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The caller therefore gets both an on-screen message and the
                    ' exception.
                    MsgBox("Error in GetSizeQDBI.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Serialises this record's public fields into the layout picked by DataFormatString and
        ''' returns that layout's text. As a side effect it overwrites the shared buffer, and the
        ''' next AsString or FromString call replaces what this call left there.
        ''' </summary>
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString
            Dim strDFS As String = Trim(UCase(DataFormatString))
            If strDFS = "QDBI" Then
                Try
                    With sQDBIInt
                        ' Each text field is right-padded with spaces to its fixed width, and a
                        ' field that is Nothing becomes all spaces. For example, PsctType "AB"
                        ' becomes "AB  " (width 4), and a Nothing PsctDesc becomes 60 spaces.
                        ' PadRight never shortens, so a longer value such as "ABCDE" reaches
                        ' VBStrToHPStr at its full length of 5.
                        If Not PsctType Is Nothing Then .PsctType = VBStrToHPStr(PsctType.PadRight(4), 4) Else .PsctType = VBStrToHPStr(Space(4), 4)
                        If Not PsctDesc Is Nothing Then .PsctDesc = VBStrToHPStr(PsctDesc.PadRight(60), 60) Else .PsctDesc = VBStrToHPStr(Space(60), 60)
                        If Not PsctAbbr Is Nothing Then .PsctAbbr = VBStrToHPStr(PsctAbbr.PadRight(16), 16) Else .PsctAbbr = VBStrToHPStr(Space(16), 16)
                        If Not PsctCategory Is Nothing Then .PsctCategory = VBStrToHPStr(PsctCategory.PadRight(4), 4) Else .PsctCategory = VBStrToHPStr(Space(4), 4)
                        If Not PsctTypeActual Is Nothing Then .PsctTypeActual = VBStrToHPStr(PsctTypeActual.PadRight(4), 4) Else .PsctTypeActual = VBStrToHPStr(Space(4), 4)
                        ' The use flag and the nine misc flags are one character wide, so a
                        ' Nothing flag is stored as a single space.
                        If Not PsctUseFlag Is Nothing Then .PsctUseFlag = VBStrToHPStr(PsctUseFlag.PadRight(1), 1) Else .PsctUseFlag = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag02 Is Nothing Then .PsctMiscFlag02 = VBStrToHPStr(PsctMiscFlag02.PadRight(1), 1) Else .PsctMiscFlag02 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag03 Is Nothing Then .PsctMiscFlag03 = VBStrToHPStr(PsctMiscFlag03.PadRight(1), 1) Else .PsctMiscFlag03 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag04 Is Nothing Then .PsctMiscFlag04 = VBStrToHPStr(PsctMiscFlag04.PadRight(1), 1) Else .PsctMiscFlag04 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag05 Is Nothing Then .PsctMiscFlag05 = VBStrToHPStr(PsctMiscFlag05.PadRight(1), 1) Else .PsctMiscFlag05 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag06 Is Nothing Then .PsctMiscFlag06 = VBStrToHPStr(PsctMiscFlag06.PadRight(1), 1) Else .PsctMiscFlag06 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag07 Is Nothing Then .PsctMiscFlag07 = VBStrToHPStr(PsctMiscFlag07.PadRight(1), 1) Else .PsctMiscFlag07 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag08 Is Nothing Then .PsctMiscFlag08 = VBStrToHPStr(PsctMiscFlag08.PadRight(1), 1) Else .PsctMiscFlag08 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag09 Is Nothing Then .PsctMiscFlag09 = VBStrToHPStr(PsctMiscFlag09.PadRight(1), 1) Else .PsctMiscFlag09 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag10 Is Nothing Then .PsctMiscFlag10 = VBStrToHPStr(PsctMiscFlag10.PadRight(1), 1) Else .PsctMiscFlag10 = VBStrToHPStr(Space(1), 1)
                        ' The audit id is given width 8 in this layout but width 4 in the other
                        ' one, so the same value is handled at different widths depending on the
                        ' format string.
                        If Not PsctAuditId Is Nothing Then .PsctAuditId = VBStrToHPStr(PsctAuditId.PadRight(8), 8) Else .PsctAuditId = VBStrToHPStr(Space(8), 8)
                        ' Unlike the text fields, the audit date and time are written with the
                        ' unsigned numeric converters in this layout, and the time is passed the
                        ' extra arguments 8 and 0.
                        .PsctAuditDate = VBDateToHPUnsignedNum(PsctAuditDate)
                        .PsctAuditTime = VarToHPUnsignedNum(PsctAuditTime, 8, 0)

                        ' The text comes from the layout structure's own AsString over the buffer
                        ' just filled, so its total length and field order are set by that
                        ' structure rather than by this method.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' This is the same field copy as in the QDBI branch, with the same widths
                    ' except for the audit id and a different encoding for the audit date and
                    ' time.
                    With sHPInt
                        If Not PsctType Is Nothing Then .PsctType = VBStrToHPStr(PsctType.PadRight(4), 4) Else .PsctType = VBStrToHPStr(Space(4), 4)
                        If Not PsctDesc Is Nothing Then .PsctDesc = VBStrToHPStr(PsctDesc.PadRight(60), 60) Else .PsctDesc = VBStrToHPStr(Space(60), 60)
                        If Not PsctAbbr Is Nothing Then .PsctAbbr = VBStrToHPStr(PsctAbbr.PadRight(16), 16) Else .PsctAbbr = VBStrToHPStr(Space(16), 16)
                        If Not PsctCategory Is Nothing Then .PsctCategory = VBStrToHPStr(PsctCategory.PadRight(4), 4) Else .PsctCategory = VBStrToHPStr(Space(4), 4)
                        If Not PsctTypeActual Is Nothing Then .PsctTypeActual = VBStrToHPStr(PsctTypeActual.PadRight(4), 4) Else .PsctTypeActual = VBStrToHPStr(Space(4), 4)
                        If Not PsctUseFlag Is Nothing Then .PsctUseFlag = VBStrToHPStr(PsctUseFlag.PadRight(1), 1) Else .PsctUseFlag = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag02 Is Nothing Then .PsctMiscFlag02 = VBStrToHPStr(PsctMiscFlag02.PadRight(1), 1) Else .PsctMiscFlag02 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag03 Is Nothing Then .PsctMiscFlag03 = VBStrToHPStr(PsctMiscFlag03.PadRight(1), 1) Else .PsctMiscFlag03 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag04 Is Nothing Then .PsctMiscFlag04 = VBStrToHPStr(PsctMiscFlag04.PadRight(1), 1) Else .PsctMiscFlag04 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag05 Is Nothing Then .PsctMiscFlag05 = VBStrToHPStr(PsctMiscFlag05.PadRight(1), 1) Else .PsctMiscFlag05 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag06 Is Nothing Then .PsctMiscFlag06 = VBStrToHPStr(PsctMiscFlag06.PadRight(1), 1) Else .PsctMiscFlag06 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag07 Is Nothing Then .PsctMiscFlag07 = VBStrToHPStr(PsctMiscFlag07.PadRight(1), 1) Else .PsctMiscFlag07 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag08 Is Nothing Then .PsctMiscFlag08 = VBStrToHPStr(PsctMiscFlag08.PadRight(1), 1) Else .PsctMiscFlag08 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag09 Is Nothing Then .PsctMiscFlag09 = VBStrToHPStr(PsctMiscFlag09.PadRight(1), 1) Else .PsctMiscFlag09 = VBStrToHPStr(Space(1), 1)
                        If Not PsctMiscFlag10 Is Nothing Then .PsctMiscFlag10 = VBStrToHPStr(PsctMiscFlag10.PadRight(1), 1) Else .PsctMiscFlag10 = VBStrToHPStr(Space(1), 1)
                        If Not PsctAuditId Is Nothing Then .PsctAuditId = VBStrToHPStr(PsctAuditId.PadRight(4), 4) Else .PsctAuditId = VBStrToHPStr(Space(4), 4)
                        ' In this layout the audit date and time go through the COMP converters
                        ' instead, again with 8 and 0 for the time. FromString must decode them
                        ' with the matching COMPToVBDate and COMPToVar.
                        .PsctAuditDate = VBDateToCOMP(PsctAuditDate)
                        .PsctAuditTime = VarToCOMP(PsctAuditTime, 8, 0)

                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function

        ''' <summary>
        ''' Parses str in the layout chosen by DataFormatString and returns a new record built from
        ''' it. The current instance's public fields are left unchanged, and only the shared buffer
        ''' keeps the parsed values, so callers must use the returned value.
        ''' </summary>
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_PERS_SC_TYPE
            Try
                ' The record is created through the one-argument constructor with Nothing, and
                ' afterwards only the fields copied below are filled from str.
                Dim obj As New M_PERS_SC_TYPE(Nothing)
                Dim strDFS As String = Trim(UCase(DataFormatString))
                ' The format is trimmed and upper-cased before the test, so " qdbi" also selects
                ' QDBI, while blank or unknown text falls through to the other layout.
                If strDFS = "QDBI" Then
                    ' The buffer structure's own FromString splits str into its fixed-width
                    ' character fields. Its result is stored back into the shared buffer before
                    ' any field is read out.
                    sQDBIInt = sQDBIInt.FromString(str)
                    ' Each text field is rebuilt as a String from its fixed-width characters and
                    ' then passed through HPStrToVBStr. Whatever padding that helper leaves in
                    ' place remains in the public field.
                    obj.PsctType = HPStrToVBStr(New String(sQDBIInt.PsctType))
                    obj.PsctDesc = HPStrToVBStr(New String(sQDBIInt.PsctDesc))
                    obj.PsctAbbr = HPStrToVBStr(New String(sQDBIInt.PsctAbbr))
                    obj.PsctCategory = HPStrToVBStr(New String(sQDBIInt.PsctCategory))
                    obj.PsctTypeActual = HPStrToVBStr(New String(sQDBIInt.PsctTypeActual))
                    obj.PsctUseFlag = HPStrToVBStr(New String(sQDBIInt.PsctUseFlag))
                    obj.PsctMiscFlag02 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag02))
                    obj.PsctMiscFlag03 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag03))
                    obj.PsctMiscFlag04 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag04))
                    obj.PsctMiscFlag05 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag05))
                    obj.PsctMiscFlag06 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag06))
                    obj.PsctMiscFlag07 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag07))
                    obj.PsctMiscFlag08 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag08))
                    obj.PsctMiscFlag09 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag09))
                    obj.PsctMiscFlag10 = HPStrToVBStr(New String(sQDBIInt.PsctMiscFlag10))
                    obj.PsctAuditId = HPStrToVBStr(New String(sQDBIInt.PsctAuditId))
                    ' The audit date and time are decoded with the unsigned numeric readers, the
                    ' counterparts of VBDateToHPUnsignedNum and VarToHPUnsignedNum in AsString.
                    ' The time reader is given 0 as its extra argument.
                    obj.PsctAuditDate = HPUnsignedNumToVBDate(New String(sQDBIInt.PsctAuditDate))
                    obj.PsctAuditTime = HPUnsignedNumToVar(New String(sQDBIInt.PsctAuditTime), 0)
                Else
                    sHPInt = sHPInt.FromString(str)
                    obj.PsctType = HPStrToVBStr(New String(sHPInt.PsctType))
                    obj.PsctDesc = HPStrToVBStr(New String(sHPInt.PsctDesc))
                    obj.PsctAbbr = HPStrToVBStr(New String(sHPInt.PsctAbbr))
                    obj.PsctCategory = HPStrToVBStr(New String(sHPInt.PsctCategory))
                    obj.PsctTypeActual = HPStrToVBStr(New String(sHPInt.PsctTypeActual))
                    obj.PsctUseFlag = HPStrToVBStr(New String(sHPInt.PsctUseFlag))
                    obj.PsctMiscFlag02 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag02))
                    obj.PsctMiscFlag03 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag03))
                    obj.PsctMiscFlag04 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag04))
                    obj.PsctMiscFlag05 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag05))
                    obj.PsctMiscFlag06 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag06))
                    obj.PsctMiscFlag07 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag07))
                    obj.PsctMiscFlag08 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag08))
                    obj.PsctMiscFlag09 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag09))
                    obj.PsctMiscFlag10 = HPStrToVBStr(New String(sHPInt.PsctMiscFlag10))
                    obj.PsctAuditId = HPStrToVBStr(New String(sHPInt.PsctAuditId))
                    ' This layout decodes the audit date and time with the COMP readers, matching
                    ' VBDateToCOMP and VarToCOMP in AsString.
                    obj.PsctAuditDate = COMPToVBDate(New String(sHPInt.PsctAuditDate))
                    obj.PsctAuditTime = COMPToVar(New String(sHPInt.PsctAuditTime), 0)
                End If

                Return obj

            Catch ex As Exception
                ' A single Try covers both layouts here, so a failure in either one is reported
                ' with the same Public FromString text.
                MsgBox("Error in Public FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>RETSYS and structure>M_PERS_SC_TYPE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' Converts the current instance through AsString in the requested format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Parses str through FromString and returns the resulting structure boxed as
        ''' IMasterfileRetriever, so the caller receives a copy that is separate from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return DirectCast(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

    End Structure

End Class
