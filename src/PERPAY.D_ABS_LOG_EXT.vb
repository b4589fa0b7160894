' Converts the PERPAY record D_ABS_LOG_EXT between its .NET field values and a fixed-width
' character string, and exposes that conversion through IMasterfileRetriever. Outgoing, the public
' AsString encodes each field into the private HPStruct held in sHPInt using QSSHPNET helpers.
' HPStruct.AsString then marshals that struct into unmanaged memory and turns the bytes into a
' string. Incoming reverses the path: HPStruct.FromString marshals a padded ANSI string into
' sHPInt, and the public FromString decodes each field into a new D_ABS_LOG_EXT. Both directions
' share sHPInt, so each call overwrites what the previous call left there, and the format name
' "QDBI" is rejected both ways.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

#Region "Structure Definitions"


    Partial Public Structure D_ABS_LOG_EXT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' The format string is only compared with "QDBI" after trimming and upper-casing, so "
        ''' qdbi " becomes "QDBI" and throws before sHPInt is touched. Any other value, including an
        ''' empty string, takes the same path and yields the same layout.
        ''' </summary>
        Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim S As String

            Dim DataFormat As String = Trim(UCase(DataFormatString))
            If DataFormat = "QDBI" Then
                Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
            End If

            Try
                With sHPInt
                    ' Each text field follows one rule: a non-Nothing value is right-padded with
                    ' spaces to its width, and Nothing becomes all spaces. For example, "A"
                    ' becomes "A " for this 2-wide field. PadRight only lengthens, so a value
                    ' longer than its width reaches VBStrToHPStr at full length.
                    If Not Me.AbxDiSsn Is Nothing Then
                        .AbxDiSsn = QSSHPNET.VBStrToHPStr(Me.AbxDiSsn.PadRight(2), 2)
                    Else
                        .AbxDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    ' The digit counts passed here (1 and 9, no decimals) match the 1- and
                    ' 9-character widths declared for these fields in HPStruct. The same pattern
                    ' repeats for AbxSsn20/AbxSsn2 and AbxSubSsn0/AbxSubSsn.
                    .AbxSsn0 = QSSHPNET.VarToHPUnsignedNum(Me.AbxSsn0, 1, 0)
                    .AbxSsn = QSSHPNET.VarToHPUnsignedNum(Me.AbxSsn, 9, 0)
                    If Not Me.AbxSeqNo Is Nothing Then
                        .AbxSeqNo = QSSHPNET.VBStrToHPStr(Me.AbxSeqNo.PadRight(4), 4)
                    Else
                        .AbxSeqNo = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.AbxDiSsn2 Is Nothing Then
                        .AbxDiSsn2 = QSSHPNET.VBStrToHPStr(Me.AbxDiSsn2.PadRight(2), 2)
                    Else
                        .AbxDiSsn2 = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .AbxSsn20 = QSSHPNET.VarToHPUnsignedNum(Me.AbxSsn20, 1, 0)
                    .AbxSsn2 = QSSHPNET.VarToHPUnsignedNum(Me.AbxSsn2, 9, 0)
                    If Not Me.AbxSubDiSsn Is Nothing Then
                        .AbxSubDiSsn = QSSHPNET.VBStrToHPStr(Me.AbxSubDiSsn.PadRight(2), 2)
                    Else
                        .AbxSubDiSsn = QSSHPNET.VBStrToHPStr(Space(2), 2)
                    End If
                    .AbxSubSsn0 = QSSHPNET.VarToHPUnsignedNum(Me.AbxSubSsn0, 1, 0)
                    .AbxSubSsn = QSSHPNET.VarToHPUnsignedNum(Me.AbxSubSsn, 9, 0)
                    ' Packed with 5 digits and 2 decimals into a 4-character slot. FromString
                    ' decodes it with the same 5 and 2, so the two calls must change together.
                    .AbxSubUnits = QSSHPNET.VarToCOMP3(Me.AbxSubUnits, 5, 2)
                    If Not Me.AbxSubPayType Is Nothing Then
                        .AbxSubPayType = QSSHPNET.VBStrToHPStr(Me.AbxSubPayType.PadRight(4), 4)
                    Else
                        .AbxSubPayType = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    If Not Me.AbxSubLocation Is Nothing Then
                        .AbxSubLocation = QSSHPNET.VBStrToHPStr(Me.AbxSubLocation.PadRight(4), 4)
                    Else
                        .AbxSubLocation = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' AbxFlag is zero-based while the HPStruct fields are numbered 1 to 10, so
                    ' element i goes to AbxFlag_(i+1). Elements 0 through 9 are read, and each is
                    ' one character wide.
                    If Not Me.AbxFlag(0) Is Nothing Then
                        .AbxFlag_1 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(0).PadRight(1), 1)
                    Else
                        .AbxFlag_1 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(1) Is Nothing Then
                        .AbxFlag_2 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(1).PadRight(1), 1)
                    Else
                        .AbxFlag_2 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(2) Is Nothing Then
                        .AbxFlag_3 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(2).PadRight(1), 1)
                    Else
                        .AbxFlag_3 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(3) Is Nothing Then
                        .AbxFlag_4 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(3).PadRight(1), 1)
                    Else
                        .AbxFlag_4 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(4) Is Nothing Then
                        .AbxFlag_5 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(4).PadRight(1), 1)
                    Else
                        .AbxFlag_5 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(5) Is Nothing Then
                        .AbxFlag_6 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(5).PadRight(1), 1)
                    Else
                        .AbxFlag_6 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(6) Is Nothing Then
                        .AbxFlag_7 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(6).PadRight(1), 1)
                    Else
                        .AbxFlag_7 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(7) Is Nothing Then
                        .AbxFlag_8 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(7).PadRight(1), 1)
                    Else
                        .AbxFlag_8 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(8) Is Nothing Then
                        .AbxFlag_9 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(8).PadRight(1), 1)
                    Else
                        .AbxFlag_9 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxFlag(9) Is Nothing Then
                        .AbxFlag_10 = QSSHPNET.VBStrToHPStr(Me.AbxFlag(9).PadRight(1), 1)
                    Else
                        .AbxFlag_10 = QSSHPNET.VBStrToHPStr(Space(1), 1)
                    End If
                    If Not Me.AbxRfu Is Nothing Then
                        .AbxRfu = QSSHPNET.VBStrToHPStr(Me.AbxRfu.PadRight(50), 50)
                    Else
                        .AbxRfu = QSSHPNET.VBStrToHPStr(Space(50), 50)
                    End If
                    If Not Me.AbxAuditId Is Nothing Then
                        .AbxAuditId = QSSHPNET.VBStrToHPStr(Me.AbxAuditId.PadRight(4), 4)
                    Else
                        .AbxAuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                    End If
                    ' The date and time each occupy 4 characters, with the time encoded as 8
                    ' digits and no decimals. FromString mirrors both calls with COMPToVBDate and
                    ' COMPToVar.
                    .AbxAuditDate = QSSHPNET.VBDateToCOMP(Me.AbxAuditDate)
                    .AbxAuditTime = QSSHPNET.VarToCOMP(Me.AbxAuditTime, 8, 0)
                    ' Serialization must come after every field assignment above. Any field left
                    ' unassigned here would keep whatever the last AsString or FromString call
                    ' stored in sHPInt.
                    S = .AsString

                End With
                Return S
            Catch ex As System.Exception
                ' Each catch in this structure shows a message box and then throws an
                ' ApplicationException. That exception carries the original message and stack
                ' trace only as text, not as an inner exception, so callers lose the original
                ' exception type.
                MsgBox("Error in public AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' Builds and returns a new record rather than changing Me. sHPInt is still overwritten as
        ''' a side effect. A failure inside HPStruct.FromString shows one message box there and a
        ''' second one here, and the outer message embeds the inner one.
        ''' </summary>
        Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ABS_LOG_EXT

            Try
                Dim D As New D_ABS_LOG_EXT(Nothing)

                Dim DataFormatString2 As String = Trim(UCase(DataFormatString))
                If DataFormatString2 = "QDBI" Then
                    Throw New System.ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                End If

                ' The raw string is parsed into the shared sHPInt first. Every decoding line below
                ' reads from it, so this step must come before them.
                sHPInt = sHPInt.FromString(str)

                D.AbxDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.AbxDiSsn)
                ' Numbers are decoded with zero decimals to match the encoding side. Only
                ' AbxSubUnits carries a scale, 2, and only AbxAuditDate becomes a date.
                D.AbxSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSsn0, 0)
                D.AbxSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSsn, 0)
                D.AbxSeqNo = QSSHPNET.HPStrToVBStr(sHPInt.AbxSeqNo)
                D.AbxDiSsn2 = QSSHPNET.HPStrToVBStr(sHPInt.AbxDiSsn2)
                D.AbxSsn20 = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSsn20, 0)
                D.AbxSsn2 = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSsn2, 0)
                D.AbxSubDiSsn = QSSHPNET.HPStrToVBStr(sHPInt.AbxSubDiSsn)
                D.AbxSubSsn0 = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSubSsn0, 0)
                D.AbxSubSsn = QSSHPNET.HPUnsignedNumToVar(sHPInt.AbxSubSsn, 0)
                D.AbxSubUnits = QSSHPNET.COMP3ToVar(sHPInt.AbxSubUnits, 5, 2)
                D.AbxSubPayType = QSSHPNET.HPStrToVBStr(sHPInt.AbxSubPayType)
                D.AbxSubLocation = QSSHPNET.HPStrToVBStr(sHPInt.AbxSubLocation)
                D.AbxFlag(0) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_1)
                D.AbxFlag(1) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_2)
                D.AbxFlag(2) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_3)
                D.AbxFlag(3) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_4)
                D.AbxFlag(4) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_5)
                D.AbxFlag(5) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_6)
                D.AbxFlag(6) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_7)
                D.AbxFlag(7) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_8)
                D.AbxFlag(8) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_9)
                D.AbxFlag(9) = QSSHPNET.HPStrToVBStr(sHPInt.AbxFlag_10)
                D.AbxRfu = QSSHPNET.HPStrToVBStr(sHPInt.AbxRfu)
                D.AbxAuditId = QSSHPNET.HPStrToVBStr(sHPInt.AbxAuditId)
                D.AbxAuditDate = QSSHPNET.COMPToVBDate(sHPInt.AbxAuditDate)
                D.AbxAuditTime = QSSHPNET.COMPToVar(sHPInt.AbxAuditTime, 0)

                Return D
            Catch ex As System.Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' The fixed layout of the record string. Each field is a Char array whose SizeConst sets
        ''' its width, and the declaration order is the order in the string. The widths add up to
        ''' 124 characters, so reordering or resizing one field shifts every field after it and
        ''' changes the size returned by Marshal.SizeOf.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbxDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AbxSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxSeqNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbxDiSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxSsn20() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AbxSsn2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend AbxSubDiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxSubSsn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend AbxSubSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxSubUnits() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxSubPayType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxSubLocation() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_6() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_7() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_8() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_9() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AbxFlag_10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend AbxRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AbxAuditTime() As Char


            ''' <summary>
            ''' Sizes the struct with Marshal.SizeOf and allocates an unmanaged block of that size.
            ''' StructureToPtr writes the struct into the block, and the bytes are copied into a
            ''' managed array. The Finally releases the block even when marshalling or copying
            ''' throws.
            ''' </summary>
            Friend Function AsString() As String

                Dim bytearray() As Byte
                Dim S As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ReDim bytearray(Marshal.SizeOf(Me) - 1)

                    Dim pint As IntPtr = Marshal.AllocHGlobal(mysize)

                    Try
                        Marshal.StructureToPtr(Me, pint, True)
                        Runtime.InteropServices.Marshal.Copy(pint, bytearray, 0, mysize)
                    Finally
                        Marshal.FreeHGlobal(pint)
                    End Try

                    S = ByteArrayToString(bytearray)
                Catch ex As System.Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
                Return S

            End Function

            ''' <summary>
            ''' Returns a new struct and leaves Me unchanged. StringToHGlobalAnsi writes one ANSI
            ''' byte per character, and PtrToStructure reads exactly mysize bytes back into the
            ''' fields in declaration order.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim HPStruct As New HPStruct
                    HPStruct = Nothing
                    Dim mysize As Integer = Marshal.SizeOf(Me)
                    ' Padding makes the unmanaged block hold at least a full struct's worth of
                    ' bytes. For example, a 100-character input gains 24 spaces, so the trailing
                    ' fields read as spaces. Longer input is not cut; only its first mysize bytes
                    ' are read.
                    Dim stringPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mysize)))
                    HPStruct = CType(Marshal.PtrToStructure(stringPointer, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(stringPointer)
                    Return HPStruct
                Catch ex As System.Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to one character with Chr, so the string length equals the array
            ''' length. Under VB rules, bytes above 127 go through the system ANSI code page. A
            ''' Nothing array yields a run of spaces as long as sHPInt's marshalled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim mysize As Integer = Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(Chr(32), mysize)
                    End If

                    Dim S As String = ""
                    Dim datum As Byte
                    For Each datum In byteArray
                        S &= Chr(datum).ToString
                    Next

                    Return S
                Catch ex As System.Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 little-endian bytes, two per character, so "AB"
            ''' becomes 4 bytes. This is not the reverse of ByteArrayToString, which uses one byte
            ''' per character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As System.Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_ABS_LOG_EXT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' The obj argument is ignored; the result is always the serialization of Me through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the boxed new structure that FromString builds. Me's own fields stay unchanged,
        ''' though sHPInt does not.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(FromString(str, DataFormatString), IMasterfileRetriever)
        End Function

        Partial Private Structure QDBIStruct
            Private Dummy As String
        End Structure

    End Structure

#End Region
End Class
