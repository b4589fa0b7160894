' Converts D_MESSAGE_DET values to and from fixed-width text records in one of two layouts. A
' format string picks the layout: it is trimmed and upper-cased, so "QDBI" selects the QDBI layout
' and any other value selects the HP layout. The public AsString copies each member into a shared
' nested staging structure of fixed character arrays, marshals that structure to unmanaged memory
' and reads the bytes back as one character each. FromString runs the reverse path: it pads the
' text, marshals it into the staging structure and decodes each array into a new D_MESSAGE_DET.
' The two layouts differ only in the width and encoding of Seq. D_MESSAGE_EVENT holds event fields
' and reports the record size for either layout.
Imports System.Runtime.InteropServices

Partial Public Class SYSCTL

    Partial Public Structure D_MESSAGE_DET

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        'new
        Private Structure HPStruct

            ''' <summary>
            ''' Widths in declaration order are 2, 6, 9, 1, 2 and 254 characters, 274 in all. The
            ''' ByValArray sizes fix the marshaled layout, so changing any SizeConst moves every
            ''' field after it and changes the record length that GetSize and the padding in
            ''' FromString depend on.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MessageIdType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MessageIdTo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend MessageIdOdo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MessageIdSpace() As Char
            ''' <summary>
            ''' Seq is two characters in this layout and four in QDBIStruct. This is the only width
            ''' that differs between the two records.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend Seq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=254)>
            Friend Message() As Char

            ' marshal array to HP struct 
            Friend Function AsString() As String
                ' Marshals the structure into a block of unmanaged memory and copies that block
                ' back byte for byte. The result therefore has one character per marshaled byte,
                ' in field order. The public AsString fills every array before it calls this.
                Try
                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte(
                    ) = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        System.Runtime.InteropServices.Marshal.Copy(p, byteArray, 0, size)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch e As Exception
                    ' The error path shows a message box and then throws an ApplicationException
                    ' built only from the message and stack-trace text. The original exception is
                    ' not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A shorter string is first padded with spaces to the full record length, because
            ''' PtrToStructure reads SizeOf(Me) bytes from the ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' For example, a 10-character input gains trailing spaces up to SizeOf(Me). A
                    ' string longer than that is copied whole, but PtrToStructure reads only the
                    ' structure's size, so the excess characters never reach any field.
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a new value from the unmanaged copy. Me is not
                    ' changed; the caller must assign the returned structure.
                    Dim tmpHPInt As HPStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType()), HPStruct)

                    ' Releases the ANSI copy once PtrToStructure has read it into managed arrays.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return tmpHPInt
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' recordLen is used only for a Nothing input. In that case the result is a
                    ' blank record of spaces whose length is the marshaled size of the shared
                    ' sHPInt.
                    Dim recordLen As Int32 = Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), recordLen)
                    End If

                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder

                    For Each b As Byte In byteArray
                        ' Chr turns each byte into exactly one character, so the string length
                        ' equals the byte count and the field offsets carry over unchanged.
                        builder.Append(Chr(b))
                    Next

                    Return builder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    ' UnicodeEncoding produces two bytes per character (UTF-16 little-endian). Its
                    ' output does not match the one-character-per-byte shape that
                    ' ByteArrayToString reads.
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

        End Structure

        Private Structure QDBIStruct

            ''' <summary>
            ''' Same fields and widths as HPStruct except Seq, which takes four characters here,
            ''' giving 276 characters in all.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>
            Friend MessageIdType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>
            Friend MessageIdTo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>
            Friend MessageIdOdo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
            Friend MessageIdSpace() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>
            Friend Seq() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=254)>
            Friend Message() As Char

            ' marshal array to HP struct 
            Friend Function AsString() As String
                Try
                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray As Byte(
                    ) = New Byte(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) {}
                    Dim p As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(size)

                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, p, True)
                        System.Runtime.InteropServices.Marshal.Copy(p, byteArray, 0, size)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(p)
                    End Try

                    Return ByteArrayToString(byteArray)

                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim i As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim tmpQDBIInt As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(i, Me.GetType()), QDBIStruct)

                    System.Runtime.InteropServices.Marshal.FreeHGlobal(i)
                    Return tmpQDBIInt
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' Sizes the blank result from the shared sQDBIInt, so a Nothing input yields a
                    ' QDBI-length record of spaces.
                    Dim recordLen As Int32 = Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), recordLen)
                    End If

                    Dim builder As System.Text.StringBuilder = New System.Text.StringBuilder

                    For Each b As Byte In byteArray
                        builder.Append(Chr(b))
                    Next

                    Return builder.ToString
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End Function

        End Structure

        'functions

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' Because of Trim and UCase, " qdbi " selects the QDBI branch. Anything else,
            ' including an empty string, falls through to the HP layout.
            Dim dtFmt As String = Trim(UCase(DataFormatString))
            'marshal memberwise fixed array to HP string format(not VARIABLES) 
            If dtFmt = "QDBI" Then
                Try
                    ' sQDBIInt is shared by every instance. Each call assigns all six of its
                    ' fields before marshaling, so no value from an earlier call leaks into the
                    ' output.
                    With sQDBIInt
                        ' A Nothing string becomes spaces of the field width. A non-null value is
                        ' padded to at least that width, so "A" becomes "A " before conversion.
                        If MessageIdType IsNot Nothing Then .MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdType.PadRight(2), 2) Else .MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If MessageIdTo IsNot Nothing Then .MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdTo.PadRight(6), 6) Else .MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        ' The numeric member goes through VarToHPUnsignedNum with a width of 9,
                        ' matching the nine-character array.
                        .MessageIdOdo = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MessageIdOdo, 9, 0)
                        If MessageIdSpace IsNot Nothing Then .MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdSpace.PadRight(1), 1) Else .MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' In the QDBI layout Seq is written with VarToHPUnsignedNum into four
                        ' characters. The HP branch below uses VarToCOMP instead.
                        .Seq = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(Seq, 4, 0)
                        If Message IsNot Nothing Then .Message = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Message.PadRight(254), 254) Else .Message = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(254), 254)
                        ' Returns the marshaled text of the shared structure that was just filled,
                        ' through the nested AsString.
                        Return sQDBIInt.AsString()
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            Else
                Try
                    ' Mirrors the QDBI branch field for field, but writes into the shared sHPInt,
                    ' whose Seq array is two characters wide.
                    With sHPInt
                        If MessageIdType IsNot Nothing Then .MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdType.PadRight(2), 2) Else .MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(2), 2)
                        If MessageIdTo IsNot Nothing Then .MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdTo.PadRight(6), 6) Else .MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(6), 6)
                        .MessageIdOdo = LorroZo.TELTANORNetBase.QSSHPNET.VarToHPUnsignedNum(MessageIdOdo, 9, 0)
                        If MessageIdSpace IsNot Nothing Then .MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(MessageIdSpace.PadRight(1), 1) Else .MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(1), 1)
                        ' Seq is the only field whose encoder differs between layouts. FromString
                        ' must decode it with COMPToVar to match.
                        .Seq = LorroZo.TELTANORNetBase.QSSHPNET.VarToCOMP(Seq, 4, 0)
                        If Message IsNot Nothing Then .Message = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Message.PadRight(254), 254) Else .Message = LorroZo.TELTANORNetBase.QSSHPNET.VBStrToHPStr(Space(254), 254)
                        Return sHPInt.AsString()
                    End With
                Catch e As Exception
                    MsgBox("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in public AsString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End If
        End Function
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_MESSAGE_DET
            Try
                ' The result is built in a new value, so none of Me's members are assigned during
                ' parsing.
                Dim tmp As D_MESSAGE_DET = New D_MESSAGE_DET(Nothing)
                Dim dtFmt As String = Trim(UCase(DataFormatString))

                'marshal HP string to member variables
                If dtFmt = "QDBI" Then
                    ' The nested FromString returns a new structure, and it is stored back into
                    ' the shared field. The shared staging value therefore keeps the last record
                    ' parsed by any instance.
                    sQDBIInt = sQDBIInt.FromString(str)
                    With sQDBIInt
                        tmp.MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdType))
                        tmp.MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdTo))
                        ' CInt rounds a fractional decoded value to the nearest even integer. A
                        ' value outside the Int32 range throws OverflowException, which the Catch
                        ' below rethrows as an ApplicationException.
                        tmp.MessageIdOdo = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.MessageIdOdo), 0))
                        tmp.MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdSpace))
                        tmp.Seq = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.Seq), 0))
                        ' Each character array is turned back into a String with New String and
                        ' then passed through HPStrToVBStr, the reverse of VBStrToHPStr used in
                        ' AsString.
                        tmp.Message = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.Message))
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With sHPInt
                        tmp.MessageIdType = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdType))
                        tmp.MessageIdTo = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdTo))
                        tmp.MessageIdOdo = CInt(LorroZo.TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(.MessageIdOdo), 0))
                        tmp.MessageIdSpace = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.MessageIdSpace))
                        ' COMPToVar reverses the VarToCOMP encoding that AsString applies to Seq
                        ' in this layout.
                        tmp.Seq = CInt(LorroZo.TELTANORNetBase.QSSHPNET.COMPToVar(New String(.Seq), 0))
                        tmp.Message = LorroZo.TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(.Message))
                    End With
                End If
                ' Returns the new value. Callers must use the return value, because the instance
                ' they called on keeps its old members.
                Return tmp
            Catch e As Exception
                MsgBox("Error in Public FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                Throw New ApplicationException("Error in Public FromString.  Class>SYSCTL and structure>D_MESSAGE_DET.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
            End Try
        End Function
        ''' <summary>
        ''' The obj argument is ignored; the text always comes from Me, in the layout named by
        ''' DataFormatString.
        ''' </summary>
        Public Function ObjectToString(obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        Public Function StringToObject(str As String, DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            ' The new D_MESSAGE_DET is returned as the interface type, which boxes a copy of the
            ' structure. Me is left unchanged.
            Return Me.FromString(str, DataFormatString)
        End Function

    End Structure
    Partial Public Structure D_MESSAGE_EVENT

        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are allocated only by New(dummy). A default D_MESSAGE_EVENT, such as
        ''' one declared without New, leaves both as Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        '  'new structure for MPE, includes QDBI
        Public IsDirty As Boolean
        Public MessageId As String
        Public UserId As String
        Public Message As String
        Public User As String
        Public AuditId As String
        Public AuditDate As DateTime
        Public AuditTime As Int32
        Public EventDate As DateTime
        Public EventTime As Int32
        Public EventType As String
        Public Rfu As String
        ''' <summary>
        ''' Shared staging structures. In this structure they are read only for their marshaled size
        ''' in GetSize.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this one takes an
        ''' argument it never reads in order to allocate Tag and ExtraData.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Like D_MESSAGE_DET, this comparison trims and upper-cases. "qdbi" or " QDBI" returns
            ' the QDBI size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf depends only on the field layout, not on the current contents
                    ' of the shared structure.
                    Return Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            Else
                Try
                    ' The HP size is returned for every format string other than QDBI, so an
                    ' unrecognized name silently gives this length.
                    Return Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch e As Exception
                    MsgBox("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>SYSCTL and structure>D_MESSAGE_EVENT.  message>" + e.Message.ToString() + "<stacktrace>" + e.StackTrace.ToString())
                End Try
            End If
        End Function




    End Structure


End Class
