' Converts a budget control record between its in-memory fields and a fixed-width text record in
' one of two layouts, QDBI or HP, chosen by a format string. AsString pads each field to its width
' and converts it with a QSSHPNET helper into a shared layout structure. That structure is then
' marshaled to unmanaged memory, and its bytes are read back one character per byte. FromString
' runs the same path in reverse: the text is marshaled into the shared layout, and each
' fixed-width character array is converted back into a field of a new record. The
' IMasterfileRetriever methods forward to these two, and GetSize reports the record width of each
' layout.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS

    Partial Public Structure BEN_DISTRIBUTION
        Implements TELTANORNetBase.IMasterfileRetriever
#Region "Private members needed to deal with the db file..."

        Partial Private Structure QDBIStruct
#Region " AsString"
            ''' <summary>
            ''' Returns the structure's marshaled image as a string whose length equals
            ''' Marshal.SizeOf(Me). The structure is written into a freshly allocated unmanaged
            ''' block, copied byte for byte into arr, and each byte becomes one character through
            ''' ByteArrayToString.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim tmpStr As String

                    ' SizeOf measures the unmanaged layout of the boxed value, not its managed
                    ' size. arr is sized from the same call, so the copy below fills it exactly.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim arr(0 To Marshal.SizeOf(Me) - 1) As Byte

                    ' AllocHGlobal memory is outside the garbage collector. The Finally below
                    ' releases it even when StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    tmpStr = ByteArrayToString(arr)

                    AsString = tmpStr

                Catch ex As Exception
                    ' Every method here reports a failure twice: first a message box with the text
                    ' and stack trace, then an ApplicationException carrying the same text.
                    ' Callers therefore see one exception type whatever failed.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
#Region " FromString"
            ''' <summary>
            ''' Builds a new QDBIStruct from text and returns it. The instance it is called on only
            ''' supplies the size and the type and is not changed, so callers must assign the result
            ''' to use it.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim obj As Object
                    Dim ptr As IntPtr
                    Dim result As QDBIStruct
                    Dim size As Integer

                    size = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI
                    ' code page, plus a terminating null. PtrToStructure then reads SizeOf(Me)
                    ' bytes from that buffer, so a shorter str is first padded with spaces to a
                    ' full record.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    ' PtrToStructure reads exactly size bytes. Characters past the record width
                    ' are ignored, and a string that is too long is not rejected.
                    obj = Marshal.PtrToStructure(ptr, Me.GetType)
                    result = CType(obj, QDBIStruct)
                    Marshal.FreeHGlobal(ptr)

                    FromString = result

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
#Region " ByteArrayToString"
            ''' <summary>
            ''' Maps each byte to one character through Chr, so a 40-byte array gives a 40-character
            ''' string. Chr takes byte values above 127 through the current ANSI code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim size As Integer


                    ' The fallback width comes from the shared sQDBIInt instance, not from the
                    ' array.
                    size = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields a full record of spaces rather than an empty
                        ' string. With Option Strict Off, the one-space string from Space(1) is
                        ' narrowed to the Char this String constructor needs.
                        Return New String(Space(1), size)
                    End If

                    Dim str As New System.Text.StringBuilder

                    For Each b As Byte In byteArray
                        str.Append(Chr(b))
                    Next
                    ByteArrayToString = str.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
#Region " StringToByteArray"
            ''' <summary>
            ''' Encodes as UTF-16 (UnicodeEncoding), so each character becomes two bytes: "AB" gives
            ''' four bytes. It therefore does not reverse ByteArrayToString, which uses one byte per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>BEN_DISTRIBUTION.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
#End Region
        End Structure
#End Region
    End Structure

    Partial Public Structure BUDGET_CONTROL
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are never written to or read from the record text. FromString
        ''' returns them as a new Object, an empty dictionary and False.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String 'Strings (3 for qdbi), hp (2 char), 
        Public YrNo As String 'number (1 for qdbi), hp (2 char), 
        ''' <summary>
        ''' Name exists only in the HP layout. The QDBI path neither writes nor reads it, so after a
        ''' QDBI round trip it is Nothing.
        ''' </summary>
        Public Name As String 'none (4 char alpha), hp (4 char)
        Public BcntrlStatus As String
        Public Filler As String
        Public ReviseCounter As String
        Public BdgRollCntr As String
        ''' <summary>
        ''' The four Date fields are value types, so unlike the strings they are never checked for
        ''' Nothing. An unset one holds Date's default value and is converted as that value.
        ''' </summary>
        Public AppDateYmd As Date
        Public RevDateYmd As Date
        Public BdgDateYmd As Date
        ''' <summary>
        ''' AppId, RevId and BdgId are padded to 8 characters in QDBI and to 4 in HP.
        ''' </summary>
        Public AppId As String
        Public RevId As String
        Public BdgId As String
        Public ActualsToDevDateYmd As Date

        ''' <summary>
        ''' Shared scratch layouts used by every instance. AsString fills one from the current
        ''' record and marshals it, and FromString overwrites one from the text, so after any call
        ''' they hold the last record processed.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

#Region "Create a space filled record - space."
        ''' <summary>
        ''' The argument is ignored. Calling this constructor, rather than relying on the
        ''' structure's default value, is what gives Tag and ExtraData non-Nothing values. Every
        ''' other field keeps its default: Nothing strings, default Dates and IsDirty False.
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
#End Region
#Region " GetSize"
        ''' <summary>
        ''' As in AsString and FromString, the format name is trimmed and upper-cased, so
        ''' "qdbi" or " QDBI" returns the QDBI size. Any other value returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Sizes come from the shared instances through Marshal.SizeOf, which measures the
            ' unmanaged layout. For HP, the field widths declared in HPStruct below add up to 58
            ' characters (2+2+4+1+1+2+2+8+8+8+4+4+4+8).
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try

                    GetSize = Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try

                    GetSize = Marshal.SizeOf(sHPInt)

                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
#End Region
#Region "  AsString"
        ''' <summary>
        ''' Serializes this record into one fixed-width string in the chosen layout. The format name
        ''' is trimmed and upper-cased, so Nothing, an empty string or any name other than QDBI
        ''' falls to the HP branch. In both branches each string field is padded to its width, or
        ''' replaced by spaces when Nothing, before conversion. The filled shared layout then
        ''' produces the text through its own AsString.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try

                        With Me

                            'Format this entry for writing to a QDBI format file.
                            '-------------------------------------------------------------
                            If .DiNo IsNot Nothing Then
                                ' PadRight only lengthens: DiNo "7" reaches InflateString as "7
                                ' ", while a value longer than three characters is passed on
                                ' whole. The same padding pattern applies to every string field
                                ' below.
                                sQDBIInt.DiNo = QSSHPNET.InflateString(Me.DiNo.PadRight(3), 3, "0", False)
                            Else
                                sQDBIInt.DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If
                            '-------------------------------------------------------------
                            If .YrNo IsNot Nothing Then
                                ' YrNo is padded to a single character in this branch, while the
                                ' HP branch pads it to two.
                                sQDBIInt.YrNo = QSSHPNET.VBStrToQDBIYear(Me.YrNo.PadRight(1), "XXXX")
                            Else
                                sQDBIInt.YrNo = QSSHPNET.VBStrToQDBIYear(Space(1), "XXXX")
                            End If
                            '-------------------------------------------------------------
                            If .BcntrlStatus IsNot Nothing Then
                                sQDBIInt.BcntrlStatus = QSSHPNET.VBStrToHPStr(Me.BcntrlStatus.PadRight(1), 1)
                            Else
                                sQDBIInt.BcntrlStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            '-------------------------------------------------------------
                            If .Filler IsNot Nothing Then
                                sQDBIInt.Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(1), 1)
                            Else
                                sQDBIInt.Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            '-------------------------------------------------------------
                            If .ReviseCounter IsNot Nothing Then
                                sQDBIInt.ReviseCounter = QSSHPNET.VBStrToHPStr(Me.ReviseCounter.PadRight(2), 2)
                            Else
                                sQDBIInt.ReviseCounter = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            If .BdgRollCntr IsNot Nothing Then
                                sQDBIInt.BdgRollCntr = QSSHPNET.VBStrToHPStr(Me.BdgRollCntr.PadRight(2), 2)
                            Else
                                sQDBIInt.BdgRollCntr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            sQDBIInt.AppDateYmd = QSSHPNET.VBDateToHPUnsignedNum(Me.AppDateYmd)
                            '-------------------------------------------------------------
                            sQDBIInt.RevDateYmd = QSSHPNET.VBDateToHPUnsignedNum(Me.RevDateYmd)
                            '-------------------------------------------------------------
                            sQDBIInt.BdgDateYmd = QSSHPNET.VBDateToHPUnsignedNum(Me.BdgDateYmd)
                            '-------------------------------------------------------------
                            If .AppId IsNot Nothing Then
                                ' In QDBI the three ids are padded to 8 characters; the HP branch
                                ' below pads the same fields to 4.
                                sQDBIInt.AppId = QSSHPNET.VBStrToHPStr(Me.AppId.PadRight(8), 8)
                            Else
                                sQDBIInt.AppId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '-------------------------------------------------------------
                            If .RevId IsNot Nothing Then
                                sQDBIInt.RevId = QSSHPNET.VBStrToHPStr(Me.RevId.PadRight(8), 8)
                            Else
                                sQDBIInt.RevId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '-------------------------------------------------------------
                            If .BdgId IsNot Nothing Then
                                sQDBIInt.BdgId = QSSHPNET.VBStrToHPStr(Me.BdgId.PadRight(8), 8)
                            Else
                                sQDBIInt.BdgId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                            End If
                            '-------------------------------------------------------------
                            sQDBIInt.ActualsToDevDateYmd = QSSHPNET.VBDateToHPUnsignedNum(Me.ActualsToDevDateYmd)
                            '-------------------------------------------------------------
                        End With
                        ' The record text is produced by the layout's own AsString from the values
                        ' just assigned to the shared sQDBIInt.
                        Return sQDBIInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
                ' Every format other than QDBI, including an empty or Nothing name, is written in
                ' the HP layout.
                Case Else

                    Try

                        With Me

                            'Format this entry for writing to a HP format file.
                            '-------------------------------------------------------------
                            If .DiNo IsNot Nothing Then
                                ' Each HP field is a fixed-width character array in HPStruct. Each
                                ' value is padded to the SizeConst of its field (DiNo to 2, Name
                                ' to 4) before conversion, so the array handed to the marshaler
                                ' matches its declared width.
                                sHPInt.DiNo = QSSHPNET.VBStrToHPStr(Me.DiNo.PadRight(2), 2)
                            Else
                                sHPInt.DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            If .YrNo IsNot Nothing Then
                                sHPInt.YrNo = QSSHPNET.VBStrToHPStr(Me.YrNo.PadRight(2), 2)
                            Else
                                sHPInt.YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            If .Name IsNot Nothing Then
                                ' Name is written only in this branch; the QDBI layout has no
                                ' place for it here.
                                sHPInt.Name = QSSHPNET.VBStrToHPStr(Me.Name.PadRight(4), 4)
                            Else
                                sHPInt.Name = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '-------------------------------------------------------------
                            If .BcntrlStatus IsNot Nothing Then
                                sHPInt.BcntrlStatus = QSSHPNET.VBStrToHPStr(Me.BcntrlStatus.PadRight(1), 1)
                            Else
                                sHPInt.BcntrlStatus = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            '-------------------------------------------------------------
                            If .Filler IsNot Nothing Then
                                sHPInt.Filler = QSSHPNET.VBStrToHPStr(Me.Filler.PadRight(1), 1)
                            Else
                                sHPInt.Filler = QSSHPNET.VBStrToHPStr(Space(1), 1)
                            End If
                            '-------------------------------------------------------------
                            If .ReviseCounter IsNot Nothing Then
                                sHPInt.ReviseCounter = QSSHPNET.VBStrToHPStr(Me.ReviseCounter.PadRight(2), 2)
                            Else
                                sHPInt.ReviseCounter = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            If .BdgRollCntr IsNot Nothing Then
                                sHPInt.BdgRollCntr = QSSHPNET.VBStrToHPStr(Me.BdgRollCntr.PadRight(2), 2)
                            Else
                                sHPInt.BdgRollCntr = QSSHPNET.VBStrToHPStr(Space(2), 2)
                            End If
                            '-------------------------------------------------------------
                            sHPInt.AppDateYmd = QSSHPNET.VBDateToHPStr(Me.AppDateYmd, 8)
                            '-------------------------------------------------------------
                            sHPInt.RevDateYmd = QSSHPNET.VBDateToHPStr(Me.RevDateYmd, 8)
                            '-------------------------------------------------------------
                            sHPInt.BdgDateYmd = QSSHPNET.VBDateToHPStr(Me.BdgDateYmd, 8)
                            '-------------------------------------------------------------
                            If .AppId IsNot Nothing Then
                                ' HP ids are 4 characters wide, half the QDBI width used above.
                                sHPInt.AppId = QSSHPNET.VBStrToHPStr(Me.AppId.PadRight(4), 4)
                            Else
                                sHPInt.AppId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '-------------------------------------------------------------
                            If .RevId IsNot Nothing Then
                                sHPInt.RevId = QSSHPNET.VBStrToHPStr(Me.RevId.PadRight(4), 4)
                            Else
                                sHPInt.RevId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '-------------------------------------------------------------
                            If .BdgId IsNot Nothing Then
                                sHPInt.BdgId = QSSHPNET.VBStrToHPStr(Me.BdgId.PadRight(4), 4)
                            Else
                                sHPInt.BdgId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                            End If
                            '-------------------------------------------------------------
                            sHPInt.ActualsToDevDateYmd = QSSHPNET.VBDateToHPStr(Me.ActualsToDevDateYmd, 8)
                            '-------------------------------------------------------------
                        End With
                        ' Every HPStruct field declared below is assigned in this branch before
                        ' marshaling, so no value from an earlier record carries over into the
                        ' text.
                        Return sHPInt.AsString

                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                        Throw New ApplicationException("Error in public AsString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function
#End Region
#Region " FromString"
        ''' <summary>
        ''' Parses a fixed-width record into a new BUDGET_CONTROL. It reads nothing from the
        ''' instance it is called on, only from str and the shared layouts, so any value of the
        ''' structure can make the call.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As BUDGET_CONTROL
            Try

                ' Built through the dummy constructor so that Tag and ExtraData are already set on
                ' the returned record.
                Dim rec As New BUDGET_CONTROL(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The layout's FromString returns a value, which is assigned back to
                        ' sQDBIInt. The fields below are then read from that shared copy.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With rec
                            'format from string to the structure

                            '------------------------------------------------------------
                            .DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                            '------------------------------------------------------------
                            .YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                            '------------------------------------------------------------
                            .BcntrlStatus = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BcntrlStatus))
                            '------------------------------------------------------------
                            .Filler = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Filler))
                            '------------------------------------------------------------
                            .ReviseCounter = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ReviseCounter))
                            '------------------------------------------------------------
                            .BdgRollCntr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdgRollCntr))
                            '------------------------------------------------------------
                            .AppDateYmd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AppDateYmd))
                            '------------------------------------------------------------
                            .RevDateYmd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.RevDateYmd))
                            '------------------------------------------------------------
                            .BdgDateYmd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.BdgDateYmd))
                            '------------------------------------------------------------
                            .AppId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AppId))
                            '------------------------------------------------------------
                            .RevId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RevId))
                            '------------------------------------------------------------
                            .BdgId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.BdgId))
                            '------------------------------------------------------------
                            .ActualsToDevDateYmd = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.ActualsToDevDateYmd))
                            '------------------------------------------------------------
                        End With

                    ' Every other format name, including an empty or Nothing one, is parsed as HP.
                    Case Else
                        ' The parsed layout replaces the shared sHPInt before its fields are
                        ' converted below.
                        sHPInt = sHPInt.FromString(str)

                        With rec
                            'format from string to the structure
                            '------------------------------------------------------------
                            .DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                            '------------------------------------------------------------
                            .YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                            '------------------------------------------------------------
                            .Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                            '------------------------------------------------------------
                            .BcntrlStatus = QSSHPNET.HPStrToVBStr(New String(sHPInt.BcntrlStatus))
                            '------------------------------------------------------------
                            .Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                            '------------------------------------------------------------
                            .ReviseCounter = QSSHPNET.HPStrToVBStr(New String(sHPInt.ReviseCounter))
                            '------------------------------------------------------------
                            .BdgRollCntr = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdgRollCntr))
                            '------------------------------------------------------------
                            .AppDateYmd = QSSHPNET.HPStrToVBDate(New String(sHPInt.AppDateYmd))
                            '------------------------------------------------------------
                            .RevDateYmd = QSSHPNET.HPStrToVBDate(New String(sHPInt.RevDateYmd))
                            '------------------------------------------------------------
                            .BdgDateYmd = QSSHPNET.HPStrToVBDate(New String(sHPInt.BdgDateYmd))
                            '------------------------------------------------------------
                            .AppId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AppId))
                            '------------------------------------------------------------
                            .RevId = QSSHPNET.HPStrToVBStr(New String(sHPInt.RevId))
                            '------------------------------------------------------------
                            .BdgId = QSSHPNET.HPStrToVBStr(New String(sHPInt.BdgId))
                            '------------------------------------------------------------
                            .ActualsToDevDateYmd = QSSHPNET.HPStrToVBDate(New String(sHPInt.ActualsToDevDateYmd))
                            '------------------------------------------------------------
                        End With

                End Select

                ' The record is returned by value; IsDirty stays False whichever branch ran.
                FromString = rec

            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>BUDGET_CONTROL.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
#End Region
#Region "IMasterFileRetriever stuff"
        ''' <summary>
        ''' The obj argument is not used. The text always comes from this instance's fields through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Returns the parsed record boxed as the interface type; the values of this instance play
        ''' no part.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
#End Region
#Region "Private members needed to deal with the db file..."
        '   Declaration of the internal format of the large budget control file (HP).
        Partial Private Structure HPStruct
            ''' <summary>
            ''' Fixed-width character fields in declaration order, with SizeConst setting each width
            ''' in the marshaled record. StructureToPtr throws when an array is shorter than its
            ''' SizeConst, so AsString pads each value to that width before conversion.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Name() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend BcntrlStatus() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ReviseCounter() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend BdgRollCntr() As Char
            ''' <summary>
            ''' Dates are held as 8 characters, the width AsString requests from VBDateToHPStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AppDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend RevDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend BdgDateYmd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RevId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend BdgId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ActualsToDevDateYmd() As Char
        End Structure
#End Region
    End Structure

End Class
