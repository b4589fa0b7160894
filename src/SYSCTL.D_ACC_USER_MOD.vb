' Converts a D_ACC_USER_MOD value to and from a fixed-width text record in one of two layouts,
' chosen by a format name. "QDBI" (after trimming, in any case) selects the 166-character
' QDBIStruct layout, and every other name selects the 216-character HPStruct layout. On output,
' the public AsString pads or blanks each public field and converts it through QSSHPNET into the
' fixed-size Char arrays of sQDBIInt or sHPInt. That structure's AsString then marshals it to
' unmanaged memory and reads it back one character per byte. On input, FromString parses the text
' into the same working structure and converts each array back into a new value. The
' IMasterfileRetriever members only forward to these two methods.
Option Explicit On
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Text
Imports System.Data
Partial Public Class SYSCTL
    Partial Public Structure D_ACC_USER_MOD
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        '  'PIC Z9(8)V9(0).
        ''' <summary>
        ''' HP record layout. The field widths sum to 216 characters, in this order.
        ''' </summary>
        Private Structure HPStruct
            '   01 D-ACC-USER-MOD-REC.
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UmiUserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UmiAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend UmiModId() As Char
            ''' <summary>
            ''' UserId starts at offset 62, after UmiUserId, UmiAppId and UmiModId (30+16+16). The
            ''' QDBI layout has no Umi fields, so its UserId starts at offset 0.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiModId() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime are 4 characters each here but 8 in QDBIStruct.
            ''' AuditDate and AuditTime are filled by VBDateToCOMP and VarToCOMP, not by
            ''' VBStrToHPStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char
            'PIC Z9(8)V9(0).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ModOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            ''' <summary>
            ''' Pic holds the last 18 positions (offsets 198 to 215), the same place Filler holds in
            ''' the QDBI record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Pic() As Char
            ''' <summary>
            ''' Marshals this record into an unmanaged buffer of Marshal.SizeOf bytes, copies those
            ''' bytes into a managed array and turns each byte into one character. The result is
            ''' therefore exactly as long as the marshalled record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objsize As Integer = Marshal.SizeOf(Me)
                    Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrbuf As IntPtr = Marshal.AllocHGlobal(objsize)
                    Try
                        Marshal.StructureToPtr(Me, ptrbuf, True)
                        Marshal.Copy(ptrbuf, bytearr, 0, objsize)
                    Finally
                        ' Freeing the buffer in Finally releases it even when StructureToPtr or
                        ' Copy throws.
                        Marshal.FreeHGlobal(ptrbuf)
                    End Try
                    Return (ByteArrayToString(bytearr))
                Catch ex As Exception
                    ' The error is shown to the user before it is rethrown. The
                    ' ApplicationException carries the message and stack trace only as text, not
                    ' as the original exception object.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            ''' <summary>
            ''' Builds and returns a new HPStruct from str, and Me is used only for its size and
            ''' type. Callers must therefore assign the result, as the public FromString does with
            ''' sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads the full record width from this buffer whatever the
                    ' string's length, so a shorter str is first padded with spaces to a whole record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))
                    ' StringToHGlobalAnsi wrote one byte per character, the same
                    ' one-character-per-byte form that AsString produces. If str is longer than
                    ' the record it is not cut, but only its first structsize bytes reach the
                    ' fields.
                    Dim objout As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), HPStruct)
                    ' PtrToStructure has already copied the bytes into new managed Char arrays, so
                    ' the buffer can be freed before objout is returned.
                    Marshal.FreeHGlobal(ptr)
                    Return (objout)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' objsize is used only when byteArray is Nothing, and then gives a record of
                    ' spaces as wide as the marshalled sHPInt.
                    Dim objsize As Integer = Marshal.SizeOf(SYSCTL.D_ACC_USER_MOD.sHPInt)
                    If byteArray Is Nothing Then
                        Return (New String(Space(1), objsize))
                    End If
                    Dim sb As New StringBuilder
                    For Each bytechar As Byte In byteArray
                        ' Each byte appends exactly one character, so bytes 65 and 66 become "AB".
                        ' The string length therefore always equals the array length.
                        sb.Append(Chr(CInt(bytechar)))
                    Next
                    Return (sb.ToString)
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16, two bytes per character, so "AB" gives 4 bytes rather than
            ''' the one byte per character that ByteArrayToString and FromString use. A Nothing str
            ''' makes GetBytes throw, which ends in the ApplicationException below.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record has no Umi fields, so it is 62 characters shorter than HP at the
            ''' start and 12 longer in the audit fields: 216 - 62 + 12 = 166.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend UserId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiAppId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend MiModId() As Char
            ''' <summary>
            ''' AuditId, AuditDate and AuditTime take 8 characters each, filled by VBStrToHPStr,
            ''' VBDateToHPUnsignedNum and VarToHPUnsignedNum.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char
            'PIC Z9(8)V9(0).
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend ModOption() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EnabledFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend AccessFlag() As Char
            ''' <summary>
            ''' Filler holds the last 18 positions (offsets 148 to 165), where the HP record keeps
            ''' Pic.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Filler() As Char
            ''' <summary>
            ''' Uses the same marshalling as HPStruct.AsString and yields a string of this
            ''' structure's marshalled width.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objsize As Integer = Marshal.SizeOf(Me)
                    Dim bytearr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptrbuf As IntPtr = Marshal.AllocHGlobal(objsize)
                    Try
                        Marshal.StructureToPtr(Me, ptrbuf, True)
                        Marshal.Copy(ptrbuf, bytearr, 0, objsize)
                    Finally
                        Marshal.FreeHGlobal(ptrbuf)
                    End Try
                    Return (ByteArrayToString(bytearr))
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
        End Structure ' QDBIStruct

        ''' <summary>
        ''' Copies this value's public fields into the working structure for the requested layout
        ''' and returns its fixed-width text. The working structure keeps these converted values
        ''' after the call.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            'Post all code changes to both the HP and the QDBI
            Dim datafmt As String
            Dim returnstring As String
            ' Trimming and upper-casing let " qdbi " select QDBI. Any other value, including an
            ' empty string, takes the HP branch.
            datafmt = Trim(UCase(DataFormatString))
            If datafmt = "QDBI" Then
                Try
                    With sQDBIInt
                        If UserId IsNot Nothing Then
                            ' Each text field is right-padded to its width before conversion, and
                            ' a Nothing field becomes all spaces, so UserId "ADMIN" goes in as
                            ' "ADMIN" plus 25 spaces. PadRight never shortens, so a longer value
                            ' reaches VBStrToHPStr unchanged.
                            .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                        Else
                            .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If MiAppId IsNot Nothing Then
                            .MiAppId = QSSHPNET.VBStrToHPStr(MiAppId.PadRight(16), 16)
                        Else
                            .MiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If MiModId IsNot Nothing Then
                            .MiModId = QSSHPNET.VBStrToHPStr(MiModId.PadRight(16), 16)
                        Else
                            .MiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If AuditId IsNot Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' Dates and times are not padded text: they go through QSSHPNET's
                        ' unsigned-number conversions into the 8-character QDBI fields.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        If ModOption IsNot Nothing Then
                            .ModOption = QSSHPNET.VBStrToHPStr(ModOption.PadRight(60), 60)
                        Else
                            .ModOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If EnabledFlag IsNot Nothing Then
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                        Else
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If AccessFlag IsNot Nothing Then
                            .AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
                        Else
                            .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Filler IsNot Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(18), 18)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                    End With
                    ' The result is the marshalled QDBI record, with UserId first and Filler last.
                    returnstring = sQDBIInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                'HP
                'MAKE SURE SUFFICIENT ELEMENTS IN THE BELOW STRUCTURE TO STATE 1.
                'structure d-acc-user-mod
                Try
                    With sHPInt
                        ' The HP branch writes the three Umi fields first and then the same fields
                        ' as the QDBI branch, in HPStruct's field order.
                        If UmiUserId IsNot Nothing Then
                            .UmiUserId = QSSHPNET.VBStrToHPStr(UmiUserId.PadRight(30), 30)
                        Else
                            .UmiUserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If UmiAppId IsNot Nothing Then
                            .UmiAppId = QSSHPNET.VBStrToHPStr(UmiAppId.PadRight(16), 16)
                        Else
                            .UmiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If UmiModId IsNot Nothing Then
                            .UmiModId = QSSHPNET.VBStrToHPStr(UmiModId.PadRight(16), 16)
                        Else
                            .UmiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If UserId IsNot Nothing Then
                            .UserId = QSSHPNET.VBStrToHPStr(UserId.PadRight(30), 30)
                        Else
                            .UserId = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If MiAppId IsNot Nothing Then
                            .MiAppId = QSSHPNET.VBStrToHPStr(MiAppId.PadRight(16), 16)
                        Else
                            .MiAppId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If MiModId IsNot Nothing Then
                            .MiModId = QSSHPNET.VBStrToHPStr(MiModId.PadRight(16), 16)
                        Else
                            .MiModId = QSSHPNET.VBStrToHPStr(Space(16), 16)
                        End If
                        If AuditId IsNot Nothing Then
                            ' AuditId is padded to 4 here instead of 8, and as elsewhere a longer
                            ' value is passed on unshortened.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The COMP conversions fill the 4-character HP date and time fields. The
                        ' time uses the same 8 and 0 arguments that VarToHPUnsignedNum gets in the
                        ' QDBI branch.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        If ModOption IsNot Nothing Then
                            .ModOption = QSSHPNET.VBStrToHPStr(ModOption.PadRight(60), 60)
                        Else
                            .ModOption = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If EnabledFlag IsNot Nothing Then
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(EnabledFlag.PadRight(1), 1)
                        Else
                            .EnabledFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If AccessFlag IsNot Nothing Then
                            .AccessFlag = QSSHPNET.VBStrToHPStr(AccessFlag.PadRight(1), 1)
                        Else
                            .AccessFlag = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        ' Pic fills the last 18 HP positions, where the QDBI branch writes Filler.
                        If Pic IsNot Nothing Then
                            .Pic = QSSHPNET.VBStrToHPStr(Pic.PadRight(18), 18)
                        Else
                            .Pic = QSSHPNET.VBStrToHPStr(Space(18), 18)
                        End If
                    End With
                    returnstring = sHPInt.AsString
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
            ' returnstring is always assigned by this point, because a failure in either branch
            ' leaves through the Throw.
            Return (returnstring)
        End Function

        ''' <summary>
        ''' Parses str in the requested layout into a new D_ACC_USER_MOD and returns it. This
        ''' value's public fields are not changed, but sQDBIInt or sHPInt is left holding the parsed
        ''' record.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_ACC_USER_MOD
            Try
                'structure d-acc-user-mod
                'MAKE SURE SUFFICIENT ELEMENTS IN THE BELOW STRUCTURE TO STATE 1.
                Dim outstruct As New D_ACC_USER_MOD(Nothing)
                Dim datafmt As String
                ' Uses the same selection rule as AsString, so text must be read back with the
                ' same DataFormatString it was written with.
                datafmt = Trim(UCase(DataFormatString))
                If datafmt = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    With outstruct
                        ' QDBI records have no Umi fields, so UmiUserId, UmiAppId and UmiModId are
                        ' copied from the UserId, MiAppId and MiModId arrays. A QDBI read
                        ' therefore always gives matching Umi and non-Umi values.
                        .UmiUserId = QSSHPNET.HPStrToVBStr(sQDBIInt.UserId)
                        .UmiAppId = QSSHPNET.HPStrToVBStr(sQDBIInt.MiAppId)
                        .UmiModId = QSSHPNET.HPStrToVBStr(sQDBIInt.MiModId)
                        .UserId = QSSHPNET.HPStrToVBStr(sQDBIInt.UserId)
                        .MiAppId = QSSHPNET.HPStrToVBStr(sQDBIInt.MiAppId)
                        .MiModId = QSSHPNET.HPStrToVBStr(sQDBIInt.MiModId)
                        .AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        ' These reverse the unsigned-number conversions that the QDBI branch of
                        ' AsString applies.
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        .ModOption = QSSHPNET.HPStrToVBStr(sQDBIInt.ModOption)
                        .EnabledFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.EnabledFlag)
                        .AccessFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.AccessFlag)
                        ' Only Filler is set from a QDBI record, so Pic keeps whatever outstruct
                        ' received from New D_ACC_USER_MOD(Nothing).
                        .Filler = QSSHPNET.HPStrToVBStr(sQDBIInt.Filler)
                    End With
                Else
                    'HP
                    sHPInt = sHPInt.FromString(str)
                    With outstruct
                        .UmiUserId = QSSHPNET.HPStrToVBStr(sHPInt.UmiUserId)
                        .UmiAppId = QSSHPNET.HPStrToVBStr(sHPInt.UmiAppId)
                        .UmiModId = QSSHPNET.HPStrToVBStr(sHPInt.UmiModId)
                        .UserId = QSSHPNET.HPStrToVBStr(sHPInt.UserId)
                        .MiAppId = QSSHPNET.HPStrToVBStr(sHPInt.MiAppId)
                        .MiModId = QSSHPNET.HPStrToVBStr(sHPInt.MiModId)
                        .AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        ' These reverse the COMP conversions that the HP branch of AsString
                        ' applies.
                        .AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        .AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        .ModOption = QSSHPNET.HPStrToVBStr(sHPInt.ModOption)
                        .EnabledFlag = QSSHPNET.HPStrToVBStr(sHPInt.EnabledFlag)
                        .AccessFlag = QSSHPNET.HPStrToVBStr(sHPInt.AccessFlag)
                        ' Only Pic is set from an HP record, so Filler keeps the value outstruct
                        ' started with.
                        .Pic = QSSHPNET.HPStrToVBStr(sHPInt.Pic)
                    End With
                End If
                Return (outstruct)
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_ACC_USER_MOD.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
            End Try
        End Function

        ''' <summary>
        ''' Returns this value's own AsString text in the requested layout.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return (AsString(DataFormatString))
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The parsed structure is returned boxed as IMasterfileRetriever, as a copy separate
            ' from this value.
            Return (FromString(str, DataFormatString))
        End Function
    End Structure
End Class
