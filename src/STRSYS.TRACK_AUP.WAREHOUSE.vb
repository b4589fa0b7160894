' Converts WAREHOUSE records to and from fixed-width character strings in one of two layouts,
' chosen by a format name. "QDBI" selects one layout; the match is made after trimming and
' uppercasing. Any other value selects the 104-byte HPStruct layout. The public AsString encodes
' each field through QSSHPNET helpers into a Shared scratch struct, which is marshalled to
' unmanaged memory and read back one character per byte. FromString reverses this: it pads the
' input to the struct size, marshals it into the struct and decodes each field into a new
' WAREHOUSE. TRACK_AUP's nested QDBIStruct carries the same marshalling helpers, and every method
' shows failures in a message box and then rethrows them.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.Databases.TELTANORDatabase
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class STRSYS


    Partial Public Structure TRACK_AUP
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Marshals this struct into a freshly allocated unmanaged block, copies that block
            ''' into a byte array of Marshal.SizeOf(Me) bytes, and turns each byte into one
            ''' character. The returned string is therefore exactly as long as the struct's
            ''' unmanaged size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim len As Integer
                    len = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    ' The block is freed in the Finally below, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    ' The user sees the error first, and then it is rethrown as an
                    ' ApplicationException whose text holds the original message and stack trace.
                    ' The original exception is not attached as InnerException, so callers can
                    ' inspect only that text; the same pattern is used by every method here.
                    MsgBox("Error in Internal AsString.  " &
                           "Class>STRSYS and structure>TRACK_AUP." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  " &
                                                   "Class>STRSYS and structure>TRACK_AUP." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new struct built from str and leaves Me unchanged, so callers must assign
            ''' the result. A Nothing str makes StringToHGlobalAnsi return IntPtr.Zero,
            ''' PtrToStructure then yields Nothing, and the If below returns a default QDBIStruct
            ''' whose arrays are unset.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim len As Integer
                    len = Marshal.SizeOf(Me)

                    ' Each character becomes one ANSI byte and a terminating zero is added.
                    ' PtrToStructure then reads Marshal.SizeOf(Me) bytes from this buffer, so
                    ' a shorter str is first padded with spaces to that many characters.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    Dim tmp = Marshal.PtrToStructure(ptr, Me.GetType)
                    Dim ret As QDBIStruct = If(tmp Is Nothing, New QDBIStruct, CType(tmp, QDBIStruct))
                    ' Freeing IntPtr.Zero, the Nothing-input case, does nothing, so this call
                    ' needs no guard.
                    Marshal.FreeHGlobal(ptr)
                    Return ret

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " &
                           "Class>STRSYS and structure>TRACK_AUP." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  " &
                                                   "Class>STRSYS and structure>TRACK_AUP." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Chr turns each byte into one character, so bytes 0 to 127 keep their ASCII codes and
            ''' the output is as long as the input. A Nothing array gives a string of spaces as long
            ''' as the marshalled size of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is the string " ", whose first character New String repeats len
                        ' times.
                        Return New String(Space(1), len)
                    Else
                        Dim ts As New StringBuilder()

                        For Each _byte As Byte In byteArray
                            ts.Append(Chr(_byte))
                        Next

                        Return ts.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " &
                           "Class>STRSYS and structure>TRACK_AUP." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  " &
                                                   "Class>STRSYS and structure>TRACK_AUP." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16, two bytes per character, so "AB" gives 4 bytes. It is
            ''' therefore not the inverse of ByteArrayToString, which uses one character per byte.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return New UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " &
                           "Class>STRSYS and structure>TRACK_AUP." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  " &
                                                   "Class>STRSYS and structure>TRACK_AUP." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
    End Structure

    Partial Public Structure WAREHOUSE
        Implements TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are created only by the Sub New(String) constructor; a WAREHOUSE
        ''' declared without calling it holds Nothing in both.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        'MPE Fields
        Public DiNo As String
        Public No As String
        ''' <summary>
        ''' Dist is stored only in the HP layout; in the QDBI branch of FromString it is filled from
        ''' the QDBI DiNo characters instead.
        ''' </summary>
        Public Dist As String
        Public Name As String
        Public NameAbbr As String
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        ''' <summary>
        ''' Rfu is written and read only in the HP layout, as 40 characters; FromString leaves it
        ''' Nothing for QDBI input.
        ''' </summary>
        Public Rfu As String 'RFU 1,15,r7,40


        ''' <summary>
        ''' These scratch structs are Shared. Every WAREHOUSE instance encodes into and decodes
        ''' through the same two values, so overlapping calls on different threads would mix one
        ''' record's fields into another's. A field that a branch does not assign keeps whatever the
        ''' previous call left in it.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A Visual Basic structure can't declare a parameterless Sub New, so this constructor
        ''' takes a parameter it ignores; FromString passes Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
        End Sub


        ''' <summary>
        ''' The format name is trimmed and uppercased here before comparing, as in AsString and
        ''' FromString, so "qdbi" or " QDBI" returns the QDBI size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            Else
                Try
                    ' The HP layout adds up to 2+2+2+30+8+4+4+4+4+4+40 = 104 one-byte characters,
                    ' so this returns 104.
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End If
        End Function

        ''' <summary>
        ''' Encodes this record's fields into the Shared scratch struct for the chosen format and
        ''' returns that struct's marshalled image. The format is compared after Trim and UCase, so
        ''' "qdbi" selects QDBI, while any other text, including an empty one, selects the HP
        ''' layout. A Nothing string field is replaced by spaces of the field's width, so PadRight
        ''' is never called on Nothing.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.AsString
            Dim wDataFormatString As String
            wDataFormatString = Trim(UCase(DataFormatString))
            ' The QDBI branch never assigns Dist or Rfu, so those two fields do not reach a QDBI
            ' string.
            If wDataFormatString = "QDBI" Then
                Try
                    With sQDBIInt
                        If Me.DiNo Is Nothing Then
                            ' DiNo is inflated to 3 characters with "0" fill and RightJust False.
                            ' FromString reverses this with DeflateString using HPFieldLen 2 and
                            ' RightJust True, so both calls must change together.
                            .DiNo = CType(QSSHPNET.InflateString(InStr:=Space(3), _
                                                                 HPFieldLen:=3, _
                                                                 InflatedChar:="0", _
                                                                 RightJust:=False), Char())
                        Else
                            .DiNo = CType(QSSHPNET.InflateString(InStr:=Me.DiNo.PadRight(3), _
                                                                 HPFieldLen:=3, _
                                                                 InflatedChar:="0", _
                                                                 RightJust:=False), Char())
                        End If
                        If Me.No Is Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(3), _
                                                              Length:=2), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.No.PadRight(3), _
                                                              Length:=2), Char())
                        End If
                        If Me.Name Is Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(30), _
                                                                Length:=30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.Name.PadRight(30), _
                                                                Length:=30), Char())
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(8), _
                                                                    Length:=8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.NameAbbr.PadRight(8), _
                                                                    Length:=8), Char())
                        End If
                        ' In QDBI both dates and TimeStamp go through the HP unsigned-number
                        ' conversions, whereas the HP layout uses the COMP conversions. FromString
                        ' decodes each layout with the matching inverse helpers.
                        .DateAdded = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.DateAdded), Char())
                        .DateChged = CType(QSSHPNET.VBDateToHPUnsignedNum(Me.DateChged), Char())
                        If Me.OprIdAdd Is Nothing Then
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(8), _
                                                                    Length:=8), Char())
                        Else
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.OprIdAdd.PadRight(8), _
                                                                    Length:=8), Char())
                        End If
                        If Me.OprIdChg Is Nothing Then
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(8), _
                                                                    Length:=8), Char())
                        Else
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.OprIdChg.PadRight(8), _
                                                                    Length:=8), Char())
                        End If
                        .TimeStamp = CType(QSSHPNET.VarToHPUnsignedNum(Me.TimeStamp, 8, 0), Char())
                    End With
                    ' AsString of the Shared struct serializes the values assigned just above.
                    Return sQDBIInt.AsString

                Catch ex As Exception
                    MsgBox("Error in public AsString.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else

                ' Each width passed below equals the SizeConst of the matching HPStruct field: 2
                ' for DiNo, No and Dist, 30 for Name, 8 for NameAbbr, 4 for the operator ids and
                ' 40 for Rfu. A width changed here without changing SizeConst would make the array
                ' disagree with the layout it is marshalled into.
                Try
                    With sHPInt
                        If Me.DiNo Is Nothing Then
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(2), Length:=2), Char())
                        Else
                            .DiNo = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.DiNo.PadRight(2), Length:=2), Char())
                        End If
                        If Me.No Is Nothing Then
                            .No = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(2), Length:=2), Char())
                        Else
                            .No = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.No.PadRight(2), Length:=2), Char())
                        End If
                        If Me.Dist Is Nothing Then
                            .Dist = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(2), Length:=2), Char())
                        Else
                            .Dist = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.Dist.PadRight(2), Length:=2), Char())
                        End If
                        If Me.Name Is Nothing Then
                            .Name = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(30), Length:=30), Char())
                        Else
                            .Name = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.Name.PadRight(30), Length:=30), Char())
                        End If
                        If Me.NameAbbr Is Nothing Then
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(8), Length:=8), Char())
                        Else
                            .NameAbbr = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.NameAbbr.PadRight(8), Length:=8), Char())
                        End If
                        ' Dates are encoded as COMP values into 4-character fields; COMPToVBDate
                        ' in FromString decodes them.
                        .DateAdded = CType(QSSHPNET.VBDateToCOMP(Me.DateAdded), Char())
                        .DateChged = CType(QSSHPNET.VBDateToCOMP(Me.DateChged), Char())
                        If Me.OprIdAdd Is Nothing Then
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(4), Length:=4), Char())
                        Else
                            .OprIdAdd = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.OprIdAdd.PadRight(4), Length:=4), Char())
                        End If
                        If Me.OprIdChg Is Nothing Then
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(4), Length:=4), Char())
                        Else
                            .OprIdChg = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.OprIdChg.PadRight(4), Length:=4), Char())
                        End If
                        ' TimeStamp is encoded by VarToCOMP, with 8 and 0 as its extra arguments,
                        ' into the 4-character TimeStamp field.
                        .TimeStamp = CType(QSSHPNET.VarToCOMP(Me.TimeStamp, 8, 0), Char())
                        If Me.Rfu Is Nothing Then
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(InStr:=Space(40), Length:=40), Char())
                        Else
                            .Rfu = CType(QSSHPNET.VBStrToHPStr(InStr:=Me.Rfu.PadRight(40), Length:=40), Char())
                        End If
                    End With
                    Return sHPInt.AsString

                Catch ex As Exception
                    MsgBox("Error in public AsString.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function

        ''' <summary>
        ''' Decodes str into a new WAREHOUSE and leaves Me unchanged; IsDirty of the result is
        ''' False. As a side effect it overwrites the Shared scratch struct for the chosen format,
        ''' using the same Trim and UCase format rule as AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, _
                                   ByVal DataFormatString As String _
                                  ) As WAREHOUSE
            Dim wReturn As WAREHOUSE
            Dim wDataFormatString As String
            Try
                ' The constructor argument is ignored; calling this constructor only ensures Tag
                ' and ExtraData exist on the result.
                wReturn = New WAREHOUSE(Nothing)
                wDataFormatString = Trim(UCase(DataFormatString))
                If wDataFormatString = "QDBI" Then
                    ' The Shared struct is replaced by the decoded copy, so its arrays now hold
                    ' the input's characters for the field reads below.
                    sQDBIInt = sQDBIInt.FromString(str)
                    wReturn.DiNo = QSSHPNET.DeflateString(HPInStr:=New String(sQDBIInt.DiNo), _
                                                          HPFieldLen:=2, _
                                                          InflatedChar:="0", _
                                                          RightJust:=True)
                    wReturn.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                    ' The QDBI layout has no Dist field, so Dist is decoded from the same DiNo
                    ' characters that DiNo itself is deflated from.
                    wReturn.Dist = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.DiNo))
                    wReturn.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                    wReturn.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.NameAbbr))
                    wReturn.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    wReturn.DateChged = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                    wReturn.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    wReturn.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                    ' CType converts the decoded value to Integer; a value outside Integer range
                    ' makes it throw, and the error is reported by the handler below.
                    wReturn.TimeStamp = CType(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), _
                                                            Dig:=0), Integer)

                Else

                    ' The HP path decodes all eleven fields, including Dist and Rfu, each from its
                    ' own fixed slot.
                    sHPInt = sHPInt.FromString(str)
                    wReturn.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    wReturn.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                    wReturn.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    wReturn.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                    wReturn.NameAbbr = QSSHPNET.HPStrToVBStr(New String(sHPInt.NameAbbr))
                    wReturn.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    wReturn.DateChged = QSSHPNET.COMPToVBDate(New String(sHPInt.DateChged))
                    wReturn.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    wReturn.OprIdChg = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdChg))
                    wReturn.TimeStamp = CType(QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), _
                                                                 Dig:=0), Integer)
                    wReturn.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If
                Return wReturn
            Catch ex As Exception
                MsgBox("Error in Public FromString.  " &
                       "Class>STRSYS and structure>WAREHOUSE." &
                       "  message>" & ex.Message.ToString &
                       "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  " &
                                               "Class>STRSYS and structure>WAREHOUSE." &
                                               "  message>" & ex.Message.ToString &
                                               "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is ignored; the result is always this instance serialized by AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, _
                                       ByVal DataFormatString As String _
                                       ) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new WAREHOUSE boxed as the interface and does not update Me, so callers must
        ''' use the returned object.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, _
                                       ByVal DataFormatString As String _
                                       ) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Each of the eleven Char arrays is marshalled inline, and with a structure's default ANSI
        ''' character set each Char takes one byte. The record is therefore 104 bytes with fixed
        ''' offsets: DiNo 0-1, No 2-3, Dist 4-5, Name 6-35, NameAbbr 36-43, DateAdded 44-47,
        ''' DateChged 48-51, OprIdAdd 52-55, OprIdChg 56-59, TimeStamp 60-63 and Rfu 64-103.
        ''' </summary>
        Private Structure HPStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend No As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateChged As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdChg As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu As Char()

            ''' <summary>
            ''' Produces a 104-character string, one character per marshalled byte, with fields at
            ''' the offsets listed on the structure.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim len As Integer
                    len = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(len)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, len)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(arr)

                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Returns a new HPStruct and leaves Me unchanged. For example, a 10-character str is
            ''' padded to 104 characters, so DiNo, No, Dist and the first four characters of Name
            ''' come from the input and every later field reads as spaces. For a str longer than 104
            ''' characters, only its first 104 bytes are read.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim len As Integer
                    len = Marshal.SizeOf(Me)

                    ' PtrToStructure reads 104 bytes from this buffer, so a shorter str is
                    ' first padded with spaces to 104 characters, the length produced by
                    ' AsString.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(len)))

                    Dim tmp = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' tmp is Nothing only when str was Nothing, since StringToHGlobalAnsi then
                    ' returned IntPtr.Zero; that case yields a default HPStruct whose arrays are
                    ' unset.
                    Dim ret As HPStruct = If(tmp Is Nothing, New HPStruct, CType(tmp, HPStruct))
                    Marshal.FreeHGlobal(ptr)
                    Return ret

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array gives 104 spaces, the marshalled size of sHPInt. Otherwise each byte
            ''' becomes one character through Chr, so a 104-byte image gives a 104-character string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim len As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), len)
                    Else
                        Dim ts As New StringBuilder()

                        For Each _byte As Byte In byteArray
                            ts.Append(Chr(_byte))
                        Next

                        Return ts.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' The result holds two UTF-16 bytes per character, so a 104-character record gives 208
            ''' bytes.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Return New UnicodeEncoding().GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " &
                           "Class>STRSYS and structure>WAREHOUSE." &
                           "  message>" & ex.Message.ToString &
                           "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  " &
                                                   "Class>STRSYS and structure>WAREHOUSE." &
                                                   "  message>" & ex.Message.ToString &
                                                   "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

End Class
