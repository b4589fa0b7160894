' Converts TXSIT14 records between a managed structure of dates, strings and doubles and
' fixed-width character records in one of two layouts, chosen by a format string: "QDBI" selects a
' 70-character layout and any other value selects a 50-character HP layout. On output, the public
' AsString passes each field through a QSSHPNET conversion helper into a staging structure. That
' structure's own AsString then marshals it to unmanaged memory and reads it back as one character
' per byte. FromString runs the other way: it loads the string through an ANSI buffer into the
' staging structure and decodes each field into a new record. The staging instances sHPInt and
' sQDBIInt are Shared, so every TXSIT14 value and every call writes to the same two structures.
' TXSIT05's QDBIStruct carries the same set of marshalling helpers.
Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports System.Collections.Generic


Partial Public Class PERPAY


#Region "TXSIT05"
    Partial Public Structure TXSIT05
        Implements TELTANORNetBase.IMasterfileRetriever


        Partial Private Structure QDBIStruct
			
#Region " Internal Operations "
            ''' <summary>
            ''' Format Struct as a string (for sending to FDR)
            ''' </summary>
            ''' <returns></returns>
            ''' <remarks></remarks>
            Friend Function AsString() As String
                Dim ret As String
                Try
                    ' SizeOf measures the marshalled layout rather than the managed fields, so arr
                    ' and the unmanaged block have the same length and Copy fills arr completely.
                    Dim arrSize As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(arrSize)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, arr, 0, arrSize)
                        ' Freed in the Finally after Marshal.Copy has taken the bytes, and also when
                        ' marshalling throws.
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' ByteArrayToString turns each byte into one character, so the returned string
                    ' is exactly the structure's marshalled length.
                    ret = TXSIT05.QDBIStruct.ByteArrayToString(arr)
                Catch ex As Exception
                    ' MsgBox shows a modal dialog and waits for it to close before the rethrow
                    ' runs. The new ApplicationException carries the original message and stack
                    ' trace only as text, without setting InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Finally
                End Try

                Return ret
            End Function

            ''' <summary>
            ''' Format Struct from string (from reading FDR file)
            ''' </summary>
            ''' <param name="str">String to parse into Struct</param>
            ''' <returns>Struct (self)</returns>
            ''' <remarks></remarks>
            Friend Function FromString(ByVal str As String) As TXSIT05.QDBIStruct
                Dim ret As TXSIT05.QDBIStruct
                Try
                    Dim arrSize As Integer = Marshal.SizeOf(Me)
                    ' PtrToStructure reads this struct's full marshalled size from the buffer, so a
                    ' shorter str is first padded with spaces to a complete record.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                    ' PtrToStructure reads only the first SizeOf bytes, so characters past the
                    ' record length in a longer str are ignored.
                    Dim data As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                    ' When str is Nothing, StringToHGlobalAnsi returns IntPtr.Zero and
                    ' PtrToStructure returns Nothing. A default structure whose arrays are Nothing
                    ' is then returned instead of failing the cast, and freeing IntPtr.Zero on the
                    ' next line does nothing.
                    ret = If(data Is Nothing, New TXSIT05.QDBIStruct, CType(data, TXSIT05.QDBIStruct))
                    Marshal.FreeHGlobal(ptr)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Finally
                End Try

                ' Me is left unchanged and the parsed structure is returned, so callers must
                ' assign the result, as TXSIT14.FromString does with its shared staging fields.
                Return ret
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Dim ret As String
                Try
					' arrSize matters only for the Nothing case. It comes from TXSIT05's shared
					' QDBI instance, so the blank string has the length of a marshalled record.
					Dim arrSize As Integer = Marshal.SizeOf(TXSIT05.sQDBIInt)

                    If byteArray Is Nothing Then
                        ret = New String(CChar(Space(1)), (arrSize))
                        Exit Try
                    Else
                        'Need to just fill ret with spaces (1 byte each), and return that
                    End If

                    Dim result As New StringBuilder
                    ' Chr maps bytes 0 to 127 directly and higher bytes through the current
                    ' culture's ANSI code page, giving exactly one character per byte.
                    For Each b As Byte In byteArray
                        result.Append(Chr(b))
                    Next b
                    ret = result.ToString

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Finally
                End Try

                Return ret
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    'Sub in unicode encoder (alternative is utf8 encoder)
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                    ' UnicodeEncoding produces UTF-16 little-endian with no byte-order mark, two
                    ' bytes per character, unlike the one-byte-per-character strings
                    ' ByteArrayToString builds. A Nothing str makes GetBytes throw, and the
                    ' exception is wrapped below.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT05.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                Finally
                End Try
			End Function
#End Region
        End Structure
    End Structure
#End Region

#Region "TXSIT14"
		Partial Public Structure TXSIT14
			Implements TELTANORNetBase.IMasterfileRetriever

            ''' <summary>
            ''' Tag and ExtraData hold caller data only; neither is written to or read from either
            ''' record layout.
            ''' </summary>
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            ''' <summary>
            ''' Neither AsString nor FromString touches IsDirty, so records built by FromString
            ''' start with it False.
            ''' </summary>
            Public IsDirty As Boolean
            ''' <summary>
            ''' The seven Txsit14 fields below are the record content, and each maps to the
            ''' same-named char array in HPStruct and QDBIStruct.
            ''' </summary>
            Public Txsit14EffDate As DateTime
            Public Txsit14AuditDate As DateTime
            Public Txsit14AuditId As String
            Public Txsit14Comment As String
            Public Txsit14SupRate As Double
            Public Txsit14TaxRate As Double
            Public Txsit14Whallow As Double

            ''' <summary>
            ''' These staging structures are Shared. Each call fills or replaces them before use,
            ''' and whatever record was handled last stays in them until the next call.
            ''' </summary>
            Private Shared sHPInt As New HPStruct
            Private Shared sQDBIInt As New QDBIStruct

            ''' <summary>
            ''' A structure cannot declare a parameterless Sub New, so dummy carries no value. It
            ''' lets FromString create a record with Tag and ExtraData allocated, whereas a TXSIT14
            ''' declared with a plain Dim leaves both as Nothing.
            ''' </summary>
            Public Sub New(ByVal dummy As String)
                Tag = New Object
                ExtraData = New Dictionary(Of String, Object)
            End Sub

            Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
                ' Any format other than QDBI, including Nothing or an empty string, falls to the
                ' HP branch.
                Dim ret As Integer
                ' The format is trimmed and upper-cased here, as AsString and FromString do. So
                ' "qdbi" or " QDBI" here returns the QDBI size of 70 rather than the HP size of 50.
                If Trim(UCase(DataFormatString)) = "QDBI" Then
                    Try
                        ret = Marshal.SizeOf(sQDBIInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                Else
                    Try
                        ret = Marshal.SizeOf(sHPInt)
                    Catch ex As Exception
                        MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                End If
                Return ret
            End Function

            Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
                ' Every one of the seven staging fields is assigned on each call in both branches,
                ' so nothing from an earlier record or FromString call carries into the output.
                Dim ret As String
                Dim dataFmt As String = Trim(UCase(DataFormatString))
                If dataFmt = "QDBI" Then
                    Try
                        With sQDBIInt
                            ' QDBI dates go into 8-character fields through VBDateToHPUnsignedNum,
                            ' whereas HP dates go into 4-character fields through VBDateToCOMP.
                            ' The helper's result must be at least the SizeConst length, or
                            ' StructureToPtr in the staging AsString throws.
                            .Txsit14EffDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Txsit14EffDate), Char())
                            .Txsit14AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(Txsit14AuditDate), Char())
                            If Txsit14AuditId IsNot Nothing Then
                                ' PadRight only pads, so "AB" becomes "AB" followed by six spaces
                                ' before conversion. A value longer than 8 is passed whole,
                                ' leaving its final length to VBStrToHPStr. A Nothing ID is sent
                                ' as 8 spaces.
                                .Txsit14AuditId = CType(QSSHPNET.VBStrToHPStr(Txsit14AuditId.PadRight(8), 8), Char())
                            Else
                                .Txsit14AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                            End If
                            If Txsit14Comment IsNot Nothing Then
                                .Txsit14Comment = CType(QSSHPNET.VBStrToHPStr(Txsit14Comment.PadRight(30), 30), Char())
                            Else
                                .Txsit14Comment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' These numeric arguments pair with those used when decoding in
                            ' FromString: rates encoded with 0 and 4 are decoded with 4, and
                            ' Whallow encoded with 5 and 2 is decoded with 2. Whallow is the one
                            ' field sent through a signed converter.
                            .Txsit14SupRate = CType(QSSHPNET.VarToHPUnsignedNum(Txsit14SupRate, 0, 4), Char())
                            .Txsit14TaxRate = CType(QSSHPNET.VarToHPUnsignedNum(Txsit14TaxRate, 0, 4), Char())
                            .Txsit14Whallow = CType(QSSHPNET.VarToQDBISignedNum(Txsit14Whallow, 5, 2), Char())
                        End With
                        ' sQDBIInt is a Shared value-type field, so the With block above changed
                        ' it in place and its AsString now marshals those values.
                        ret = sQDBIInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                Else
                    Try
                        With sHPInt
                            .Txsit14EffDate = CType(QSSHPNET.VBDateToCOMP(Txsit14EffDate), Char())
                            .Txsit14AuditDate = CType(QSSHPNET.VBDateToCOMP(Txsit14AuditDate), Char())
                            If Txsit14AuditId IsNot Nothing Then
                                ' The HP audit ID field holds 4 characters against 8 in QDBI. An
                                ' ID of five to eight characters fits the QDBI record but is left
                                ' at full length by PadRight(4) here.
                                .Txsit14AuditId = CType(QSSHPNET.VBStrToHPStr(Txsit14AuditId.PadRight(4), 4), Char())
                            Else
                                .Txsit14AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                            End If
                            If Txsit14Comment IsNot Nothing Then
                                .Txsit14Comment = CType(QSSHPNET.VBStrToHPStr(Txsit14Comment.PadRight(30), 30), Char())
                            Else
                                .Txsit14Comment = CType(QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                            End If
                            ' HP rates go into 2-character COMP fields, and Whallow goes into a
                            ' 4-character COMP3 field. The 5 and 2 match the arguments COMP3ToVar
                            ' receives on decode.
                            .Txsit14SupRate = CType(QSSHPNET.VarToCOMP(Txsit14SupRate, 0, 4), Char())
                            .Txsit14TaxRate = CType(QSSHPNET.VarToCOMP(Txsit14TaxRate, 0, 4), Char())
                            .Txsit14Whallow = CType(QSSHPNET.VarToCOMP3(Txsit14Whallow, 5, 2), Char())
                        End With
                        ret = sHPInt.AsString()
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    End Try
                End If
                Return ret
            End Function

            Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSIT14
                Dim ret As TXSIT14
                Try
                    ' The result is a fresh record and Me's fields are neither read nor changed,
                    ' so calling this on any TXSIT14 value gives the same output. The dummy
                    ' constructor allocates Tag and ExtraData for it.
                    Dim rec As New TXSIT14(Nothing)
                    Dim dataFmt As String = Trim(UCase(DataFormatString))
                    If dataFmt = "QDBI" Then
                        ' The parsed structure replaces the shared one, so sQDBIInt holds this
                        ' record until the next AsString or FromString call.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' New String rebuilds each fixed-width field as text. If str was Nothing
                        ' the arrays are Nothing, and New String then gives the converters an
                        ' empty string.
                        rec.Txsit14EffDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit14EffDate))
                        rec.Txsit14AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.Txsit14AuditDate))
                        rec.Txsit14AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit14AuditId))
                        rec.Txsit14Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Txsit14Comment))
                        ' The trailing 4 matches the last argument used when the rate was encoded
                        ' in AsString, and CDbl turns the helper's result into Double.
                        rec.Txsit14SupRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit14SupRate), 4))
                        rec.Txsit14TaxRate = CDbl(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.Txsit14TaxRate), 4))
                        ' Whallow is the only QDBI field decoded as signed, with 2 matching its
                        ' encode-side argument.
                        rec.Txsit14Whallow = Convert.ToDouble(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.Txsit14Whallow), 2))
                    Else
                        sHPInt = sHPInt.FromString(str)
                        rec.Txsit14EffDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit14EffDate))
                        rec.Txsit14AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.Txsit14AuditDate))
                        rec.Txsit14AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit14AuditId))
                        rec.Txsit14Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Txsit14Comment))
                        rec.Txsit14SupRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.Txsit14SupRate), 4))
                        rec.Txsit14TaxRate = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.Txsit14TaxRate), 4))
                        ' The HP decode of Whallow takes both 5 and 2, the same pair VarToCOMP3
                        ' received, while the QDBI decode takes only 2.
                        rec.Txsit14Whallow = CDbl(QSSHPNET.COMP3ToVar(New String(sHPInt.Txsit14Whallow), 5, 2))
                    End If
                    ret = rec
                Catch ex As Exception
                    MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
                Return ret
            End Function

            Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
                ' obj is ignored and this value is formatted, so passing a different record as obj
                ' still returns this record's string.
                Return AsString(DataFormatString)
            End Function

            Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
                ' The new TXSIT14 is boxed into the interface. Callers cast it back to read
                ' fields, and later changes to the boxed copy do not reach any other copy.
                Return FromString(str, DataFormatString)
            End Function

            ''' <summary>
            ''' The fields are laid out sequentially in declaration order, one byte per char:
            ''' EffDate at 0-3, AuditDate 4-7, AuditId 8-11, Comment 12-41, SupRate 42-43, TaxRate
            ''' 44-45 and Whallow 46-49, 50 bytes in all.
            ''' </summary>
            Private Structure HPStruct
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14EffDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14AuditDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14AuditId() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)> Friend Txsit14Comment() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Friend Txsit14SupRate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=2)> Friend Txsit14TaxRate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14Whallow() As Char

#Region " Internal Operations "
                ''' <summary>
                ''' Format Struct as a string (for sending to FDR)
                ''' </summary>
                ''' <returns></returns>
                ''' <remarks></remarks>
                Friend Function AsString() As String
                    Dim ret As String
                    Try
                        ' For this layout arrSize is 50, the sum of the seven SizeConst values.
                        Dim arrSize As Integer = Marshal.SizeOf(Me)
                        Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(arrSize)
                        Try
                            ' A char array shorter than its SizeConst makes StructureToPtr throw,
                            ' which surfaces as the ApplicationException below.
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, arr, 0, arrSize)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try
                        ' The result is always 50 characters long, matching GetSize for any format
                        ' other than QDBI.
                        ret = TXSIT14.HPStruct.ByteArrayToString(arr)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try

                    Return ret
                End Function

                ''' <summary>
                ''' Format Struct from string (from reading FDR file)
                ''' </summary>
                ''' <param name="str">String to parse into Struct</param>
                ''' <returns>Struct (self)</returns>
                ''' <remarks></remarks>
                Friend Function FromString(ByVal str As String) As TXSIT14.HPStruct
                    Dim ret As TXSIT14.HPStruct
                    Try
                        Dim arrSize As Integer = Marshal.SizeOf(Me)
                        ' StringToHGlobalAnsi writes one byte per character plus a terminating
                        ' zero. PtrToStructure then reads SizeOf bytes, so a shorter str is first
                        ' padded with spaces to a full 50-character record.
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                        ' A 20-character input is padded to 50 and a 60-character input is used
                        ' unpadded; in both cases only the first 50 bytes become fields.
                        Dim data As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                        ' This is the Nothing-input case again: a default HPStruct comes back with
                        ' all seven arrays set to Nothing.
                        ret = If(data Is Nothing, New TXSIT14.HPStruct, CType(data, TXSIT14.HPStruct))
                        ' PtrToStructure has already copied the bytes into managed arrays, so
                        ' freeing the buffer here leaves the returned structure intact.
                        Marshal.FreeHGlobal(ptr)
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try

                    Return ret
                End Function

                Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                    Dim ret As String
                    Try
                        ' arrSize is 50 here, so a Nothing array yields 50 spaces, the length of a
                        ' blank HP record.
                        Dim arrSize As Integer = Marshal.SizeOf(TXSIT14.sHPInt)

                        If byteArray Is Nothing Then
                            ret = New String(CChar(Space(1)), (arrSize))
                            Exit Try
                        Else
                            'Need to just fill ret with spaces (1 byte each), and return that
                        End If

                        Dim result As New StringBuilder
                        For Each b As Byte In byteArray
                            ' Chr yields one character per byte, so a 50-byte array becomes a
                            ' 50-character string.
                            result.Append(Chr(b))
                        Next b
                        ret = result.ToString

                    Catch ex As Exception
                        MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try

                    Return ret
                End Function

                Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                    Try
                        'Sub in unicode encoder (alternative is utf8 encoder)
                        Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding
                        ' Two bytes per character means a 50-character record would become 100
                        ' bytes.
                        Return encoding.GetBytes(str)
                    Catch ex As Exception
                        MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try
                End Function
#End Region
            End Structure

            Partial Private Structure QDBIStruct
                ''' <summary>
                ''' The QDBI layout runs sequentially: EffDate at 0-7, AuditDate 8-15, AuditId
                ''' 16-23, Comment 24-53, SupRate 54-57, TaxRate 58-61 and Whallow 62-69, 70 bytes
                ''' in all.
                ''' </summary>
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend Txsit14EffDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend Txsit14AuditDate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend Txsit14AuditId() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=30)> Friend Txsit14Comment() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14SupRate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=4)> Friend Txsit14TaxRate() As Char
                <MarshalAs(UnmanagedType.ByValArray, sizeConst:=8)> Friend Txsit14Whallow() As Char

#Region " Internal Operations "
                ''' <summary>
                ''' Format Struct as a string (for sending to FDR)
                ''' </summary>
                ''' <returns></returns>
                ''' <remarks></remarks>
                Friend Function AsString() As String
                    Dim ret As String
                    Try
                        ' For this layout arrSize is 70, so arr and the unmanaged block are both
                        ' 70 bytes.
                        Dim arrSize As Integer = Marshal.SizeOf(Me)
                        Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(arrSize)
                        Try
                            Marshal.StructureToPtr(Me, ptr, True)
                            Marshal.Copy(ptr, arr, 0, arrSize)
                        Finally
                            Marshal.FreeHGlobal(ptr)
                        End Try
                        ' The result is a 70-character string, which the public AsString returns
                        ' unchanged.
                        ret = TXSIT14.QDBIStruct.ByteArrayToString(arr)
                    Catch ex As Exception
                        MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try

                    Return ret
                End Function

                ''' <summary>
                ''' Format Struct from string (from reading FDR file)
                ''' </summary>
                ''' <param name="str">String to parse into Struct</param>
                ''' <returns>Struct (self)</returns>
                ''' <remarks></remarks>
                Friend Function FromString(ByVal str As String) As TXSIT14.QDBIStruct
                    Dim ret As TXSIT14.QDBIStruct
                    Try
                        Dim arrSize As Integer = Marshal.SizeOf(Me)
                        ' A shorter input is first padded with spaces to a full 70-character QDBI
                        ' record, since PtrToStructure reads that many bytes from the buffer.
                        Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arrSize)))
                        ' Only the first 70 bytes are read, so a longer input loses everything
                        ' past the Whallow field.
                        Dim data As Object = Marshal.PtrToStructure(ptr, Me.GetType)
                        ' A Nothing input yields a default QDBIStruct with Nothing arrays rather
                        ' than an exception.
                        ret = If(data Is Nothing, New TXSIT14.QDBIStruct, CType(data, TXSIT14.QDBIStruct))
                        Marshal.FreeHGlobal(ptr)
                    Catch ex As Exception
                        MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                        Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT14.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Finally
                    End Try

                    ' The caller assigns this result to the shared sQDBIInt, replacing its
                    ' previous contents as a whole.
                    Return ret
                End Function
#End Region
            End Structure
        End Structure
#End Region

    End Class
