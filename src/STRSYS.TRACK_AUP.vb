Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase


Partial Public Class STRSYS
    Partial Public Structure TRACK_AUP
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The public fields are the managed form of one record. AsString pads each text field with
        ''' PadRight and copies it into the chosen layout through a QSSHPNET converter. FromString
        ''' fills the fields of a new value back from text.
        ''' </summary>
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkNo As String
        Public Dist As String
        Public Whouse As String
        Public Year As String
        ''' <summary>
        ''' AvgUnitPrice is a Double and goes through a numeric converter in each layout. The read
        ''' side passes the same 4 as its last argument that the write side passes.
        ''' </summary>
        Public AvgUnitPrice As Double
        Public TransGenBy As String
        Public TransNo As String
        Public TransLineNo As String
        ''' <summary>
        ''' DateAdded is a value type, so it has no Nothing case. An unset value is Date.MinValue
        ''' and still goes through the date converter of the chosen layout.
        ''' </summary>
        Public DateAdded As Date
        Public AddOprId As String
        ''' <summary>
        ''' TimeStamp is written with the arguments (8, 0) in both layouts and read back with 0 as
        ''' the last argument.
        ''' </summary>
        Public TimeStamp As Integer
        ''' <summary>
        ''' Only the HP layout writes and reads Rfu, as a 40-character field at the end of the
        ''' record.
        ''' </summary>
        Public Rfu As String
#Region "Public Interfaces"
        ''' <summary>
        ''' Picks a layout from the format name, fills the matching scratch structure field by
        ''' field, and lets that structure's own AsString marshal it to text. Every field declared
        ''' in the chosen layout is assigned on each call, so nothing from an earlier call carries
        ''' into the output. The returned text has one character per marshalled byte, which is 88
        ''' for the HP layout.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim strTemp As String
            strTemp = Trim(UCase(DataFormatString))
            ' The format name is trimmed and upper-cased first, so " qdbi " also selects QDBI. Any
            ' other value, including an empty string, selects the HP layout.
            If strTemp = "QDBI" Then
                ' Any exception from a converter or from marshalling is caught below, shown in a
                ' message box and rethrown as an ApplicationException, so callers only ever see
                ' that type.
                Try
                    ' This layout writes none of Dist, Whouse, Year or Rfu, so those values are
                    ' dropped from QDBI text.
                    With sQDBIInt
                        ' In both layouts a text field that is Nothing is written as spaces of its
                        ' field width. Unset fields therefore still produce a full-width record.
                        If DiNo IsNot Nothing Then
                            ' DiNo takes 3 characters here against 2 in the HP layout and is
                            ' padded with "0". FromString deflates it back to 2.
                            .DiNo = QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            ' The call still runs for a Nothing DiNo, so the field is overwritten
                            ' on every call and a DiNo left in the scratch structure by a previous
                            ' call is never reused.
                            .DiNo = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            ' The year takes 4 characters here and 2 in the HP layout. FromString
                            ' reads it back through the "XX" pattern.
                            .YrNo = QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If SkNo IsNot Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(1), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(1), 6)
                        End If
                        ' The price is converted with the arguments (7, 4) into the 12-character
                        ' QDBI field. FromString reads it back with QDBISignedNumToVar and the
                        ' same 4, so the two calls must change together.
                        .AvgUnitPrice = QSSHPNET.VarToQDBISignedNum(AvgUnitPrice, 7, 4)
                        If TransGenBy IsNot Nothing Then
                            .TransGenBy = QSSHPNET.VBStrToHPStr(TransGenBy.PadRight(2), 2)
                        Else
                            .TransGenBy = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If TransNo IsNot Nothing Then
                            .TransNo = QSSHPNET.VBStrToHPStr(TransNo.PadRight(6), 6)
                        Else
                            .TransNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If TransLineNo IsNot Nothing Then
                            .TransLineNo = QSSHPNET.VBStrToHPStr(TransLineNo.PadRight(4), 4)
                        Else
                            .TransLineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' In this layout the date is converted with VBDateToHPUnsignedNum into an
                        ' 8-character field. FromString reverses it with HPUnsignedNumToVBDate.
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                        If AddOprId IsNot Nothing Then
                            .AddOprId = QSSHPNET.VBStrToHPStr(AddOprId.PadRight(8), 8)
                        Else
                            .AddOprId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If

                        ' The timestamp goes through VarToHPUnsignedNum into an 8-character field,
                        ' the reverse of the HPUnsignedNumToVar call in FromString.
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                        ' The text comes from sQDBIInt only after all eleven fields declared in
                        ' QDBIStruct have been set above, so the record reflects only this call's
                        ' values.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As System.Exception
                    ' The message box blocks until the user dismisses it, and only then is the
                    ' exception rethrown to the caller.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch assigns all fifteen fields of HPStruct, including Dist, Whouse,
                ' Year and Rfu, which the QDBI branch leaves out.
                Try
                    With sHPInt
                        ' Here DiNo is written at its plain 2-character width with no zero
                        ' padding, unlike the 3-character InflateString form in the QDBI branch.
                        If DiNo IsNot Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If WhNo IsNot Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If YrNo IsNot Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If SkNo IsNot Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        If Dist IsNot Nothing Then
                            .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Whouse IsNot Nothing Then
                            .Whouse = QSSHPNET.VBStrToHPStr(Whouse.PadRight(2), 2)
                        Else
                            .Whouse = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Year IsNot Nothing Then
                            .Year = QSSHPNET.VBStrToHPStr(Year.PadRight(2), 2)
                        Else
                            .Year = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        ' The price gets the same (7, 4) arguments in both layouts, but the field
                        ' is 6 characters here against 12 in the QDBI layout.
                        .AvgUnitPrice = QSSHPNET.VarToCOMP3(AvgUnitPrice, 7, 4)
                        If TransGenBy IsNot Nothing Then
                            .TransGenBy = QSSHPNET.VBStrToHPStr(TransGenBy.PadRight(2), 2)
                        Else
                            .TransGenBy = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If TransNo IsNot Nothing Then
                            .TransNo = QSSHPNET.VBStrToHPStr(TransNo.PadRight(6), 6)
                        Else
                            .TransNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If TransLineNo IsNot Nothing Then
                            .TransLineNo = QSSHPNET.VBStrToHPStr(TransLineNo.PadRight(4), 4)
                        Else
                            .TransLineNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' Dates in this layout go through VBDateToCOMP into a 4-character field.
                        ' COMPToVBDate is the matching call in FromString.
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                        If AddOprId IsNot Nothing Then
                            ' The operator id takes 4 characters here against 8 in the QDBI
                            ' layout.
                            .AddOprId = QSSHPNET.VBStrToHPStr(AddOprId.PadRight(4), 4)
                        Else
                            .AddOprId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If

                        ' DateAdded and TimeStamp take 4 characters each here but 8 each in the
                        ' QDBI layout.
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                        ' Rfu fills the last 40 characters of the 88-character record.
                        If Rfu IsNot Nothing Then
                            .Rfu = QSSHPNET.VBStrToHPStr(Rfu.PadRight(40), 40)
                        Else
                            .Rfu = QSSHPNET.VBStrToHPStr(Space(40), 40)
                        End If

                        ' sHPInt.AsString marshals the structure and turns each byte into one
                        ' character, giving an 88-character string.
                        Return sHPInt.AsString
                    End With
                Catch ex As System.Exception
                    ' A failure inside HPStruct.AsString has already shown its own box, so the
                    ' user sees two dialogs and this message wraps the inner one. The new
                    ' exception carries text only; the original is not attached as InnerException.
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Parses str in the layout named by DataFormatString into a new TRACK_AUP. The instance it
        ''' is called on supplies only the scratch layouts sQDBIInt and sHPInt, and its public
        ''' fields are neither read nor changed. Each layout field is turned into a String with New
        ''' String over its char array. It is then passed to the converter that reverses the one
        ''' AsString used.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TRACK_AUP
            ' Rfu is never set in the QDBI branch, so it keeps whatever TRACK_AUP(Nothing) gives
            ' it.
            Dim sAUPOut As New TRACK_AUP(Nothing)
            Try
                Dim strTemp As String
                ' Format selection matches AsString. Text written under one format name must
                ' therefore be read under a name that trims and upper-cases to the same choice.
                strTemp = Trim(UCase(DataFormatString))
                If strTemp = "QDBI" Then
                    ' The parsed record is stored in sQDBIInt before its arrays are read. The
                    ' scratch structure then holds the last text read until the next AsString or
                    ' FromString call overwrites it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    sAUPOut.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    sAUPOut.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
                    sAUPOut.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                    sAUPOut.SkNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
                    ' The QDBI layout has no separate district, warehouse or year fields, so Dist,
                    ' Whouse and Year are copies of DiNo, WhNo and YrNo. A record written as QDBI
                    ' and read back loses any Dist, Whouse or Year that differed from those.
                    sAUPOut.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                    sAUPOut.Whouse = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.WhNo))
                    sAUPOut.Year = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")

                    sAUPOut.AvgUnitPrice = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AvgUnitPrice), 4)
                    sAUPOut.TransGenBy = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TransGenBy))
                    sAUPOut.TransNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TransNo))
                    sAUPOut.TransLineNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TransLineNo))

                    sAUPOut.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    sAUPOut.AddOprId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AddOprId))

                    ' If the converter returns a wider type than Integer, Option Strict Off lets
                    ' the value narrow implicitly. A value out of the Integer range then throws
                    ' OverflowException here, which surfaces as the ApplicationException below.
                    sAUPOut.TimeStamp = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                Else
                    ' The HP branch fills every public field from its own layout field, including
                    ' the separate Dist, Whouse, Year and Rfu.
                    sHPInt = sHPInt.FromString(str)
                    sAUPOut.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    sAUPOut.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
                    sAUPOut.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    sAUPOut.SkNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkNo))
                    sAUPOut.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                    sAUPOut.Whouse = QSSHPNET.HPStrToVBStr(New String(sHPInt.Whouse))
                    sAUPOut.Year = QSSHPNET.HPStrToVBStr(New String(sHPInt.Year))

                    ' COMP3ToVar receives the same (7, 4) that VarToCOMP3 got in AsString, and the
                    ' two calls must change together.
                    sAUPOut.AvgUnitPrice = QSSHPNET.COMP3ToVar(New String(sHPInt.AvgUnitPrice), 7, 4)
                    sAUPOut.TransGenBy = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransGenBy))
                    sAUPOut.TransNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransNo))
                    sAUPOut.TransLineNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.TransLineNo))

                    ' The 4-character date and timestamp are read with the COMP converters that
                    ' match VBDateToCOMP and VarToCOMP in AsString.
                    sAUPOut.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    sAUPOut.AddOprId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AddOprId))

                    sAUPOut.TimeStamp = QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0)
                    sAUPOut.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End If

                Return sAUPOut
            Catch ex As System.Exception
                ' A failure inside sHPInt.FromString has already shown its own box and thrown an
                ' ApplicationException. That exception is caught here and wrapped a second time,
                ' so the message text nests one level deeper.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' obj is not read; the text always comes from this instance.
        ''' </summary>
        Function ObjectToString(obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns a new value built from str; this instance's fields are not changed.
        ''' </summary>
        Function StringToObject(str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' CType to the interface boxes the returned structure, so the caller holds a copy.
            ' Changing it through the interface does not affect this instance.
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

#End Region

#Region "SUPPORT Primitives"
        ''' <summary>
        ''' HP layout. Each Char array marshals as one byte per character, so the record is
        ''' 2+2+2+6+2+2+2+6+2+6+4+4+4+4+40 = 88 bytes in declaration order. Reordering or resizing a
        ''' field moves every later offset.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' Each ByValArray SizeConst fixes that field's marshalled width. Marshal.SizeOf adds
            ''' these widths to get the record size used by AsString and FromString.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend YrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Dist() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Whouse() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend Year() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend AvgUnitPrice() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TransGenBy() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TransNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TransLineNo() As Char
            ''' <summary>
            ''' DateAdded starts at offset 36, because 2+2+2+6+2+2+2+6+2+6+4 characters come before
            ''' it.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend DateAdded() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend AddOprId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TimeStamp() As Char
            ''' <summary>
            ''' Rfu closes the record and sits at offsets 48 through 87, since the fields before it
            ''' total 48 characters.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=40)> _
            Friend Rfu() As Char
            ''' <summary>
            ''' Marshals this structure into a block of unmanaged memory, copies the block into a
            ''' byte array, and converts the array to a string with one character per byte.
            ''' </summary>
            Friend Function AsString() As String
                Dim iStructSize As Integer         'size of structure
                Dim arrbyt() As Byte    'array to receive data
                Dim iPtr As IntPtr      'pointer object for unmanaged memory

                Try
                    ' Marshal.SizeOf follows the MarshalAs sizes (88 bytes), not the lengths of
                    ' the managed arrays.
                    iStructSize = Marshal.SizeOf(Me)
                    ReDim arrbyt(Marshal.SizeOf(Me) - 1)
                    ' The block is exactly iStructSize bytes, which matches the copy length below.
                    ' Marshal.Copy therefore reads the whole record and nothing beyond it.
                    iPtr = Marshal.AllocHGlobal(iStructSize)
                    Try
                        Marshal.StructureToPtr(Me, iPtr, True)
                        Marshal.Copy(iPtr, arrbyt, 0, iStructSize)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws, before the outer Catch shows its message.
                        Marshal.FreeHGlobal(iPtr)
                    End Try
                    ' Each byte becomes one character, so the string length equals the layout
                    ' size.
                    AsString = ByteArrayToString(arrbyt)

                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Builds a new HPStruct from text by copying the text into unmanaged ANSI memory and
            ''' marshalling it back to a structure. The instance it is called on supplies only its
            ''' size and type, and the result is returned rather than stored in Me.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim iStringSize As Integer
                Dim iPtr As IntPtr
                Dim obj As Object

                Try
                    iStringSize = Marshal.SizeOf(Me)
                    ' str is converted to ANSI and the structure is read from the start of that
                    ' buffer. A shorter str is first padded with spaces to the full 88-character
                    ' layout.
                    iPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iStringSize)))
                    ' PtrToStructure reads SizeOf bytes from the start of the buffer, so any
                    ' characters after the 88th are ignored.
                    obj = Marshal.PtrToStructure(iPtr, Me.GetType())
                    FromString = CType(obj, HPStruct)
                    Marshal.FreeHGlobal(iPtr)
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function
            ''' <summary>
            ''' Turns marshalled bytes into text with one Chr per byte. Because it is Shared it
            ''' cannot see the instance being serialized, so it takes the size of a blank record
            ''' from sHPInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim iStructSize As Integer

                Try
                    iStructSize = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' Nothing yields a blank record of the HP layout length, 88 spaces.
                        ByteArrayToString = New String(CChar(Space(1)), iStructSize)
                    Else
                        ' A StringBuilder collects the characters so that no new string is created
                        ' for each of the 88 bytes.
                        Dim sb As System.Text.StringBuilder = New System.Text.StringBuilder()
                        Dim b As Byte
                        For Each b In byteArray
                            sb.Append(Chr(b))
                        Next b
                        ByteArrayToString = sb.ToString()
                    End If
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Encodes with UnicodeEncoding at two bytes per character, so an 88-character record
            ''' gives 176 bytes. That is not the one-byte-per-character form ByteArrayToString
            ''' reads.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Dim arrb() As Byte

                Try
                    Dim uEncoding1 As New System.Text.UnicodeEncoding()
                    arrb = uEncoding1.GetBytes(str)
                    StringToByteArray = arrb
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>TRACK_AUP.  message>" & ex.Message.ToString & "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' QDBI layout. The fields declared here take 3+2+4+6+12+2+6+4+8+8+8 = 63 characters in
            ''' this order. DiNo, YrNo, AvgUnitPrice, DateAdded, AddOprId and TimeStamp are wider
            ''' than in the HP layout, and there are no Dist, Whouse, Year or Rfu fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend DiNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend WhNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend YrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend SkNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=12)> _
            Friend AvgUnitPrice() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend TransGenBy() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=6)> _
            Friend TransNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend TransLineNo() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend DateAdded() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend AddOprId() As Char
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
            Friend TimeStamp() As Char
        End Structure
#End Region
    End Structure
End Class
