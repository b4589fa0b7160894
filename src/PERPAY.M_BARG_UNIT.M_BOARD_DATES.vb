' Converts M_BARG_UNIT values to and from fixed-width text records in one of two layouts, chosen
' by a format name: "QDBI" (trimmed, any case) picks the QDBI layout and any other name picks the
' HP layout. The public AsString copies each field, padded to its width, into a Shared private
' staging structure, marshals that structure into unmanaged memory and turns each byte into one
' character. FromString runs the same path in reverse and builds a new value from the staged
' fields. Because the staging records are Shared, every instance writes into the same two buffers.
' M_BOARD_DATES holds identifiers, 50 board dates and audit fields, and reports its record widths
' through the same format-name choice.
Option Strict Off
Option Explicit On

Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports DateTime = System.DateTime

Partial Public Class PERPAY


	Partial Public Structure M_BARG_UNIT
        Implements IMasterfileRetriever
	''' <summary>
	''' HP record layout: each field is a Char array whose SizeConst is its width in the marshalled
	''' record, and the widths add up to 54 characters (2+2+30+8+4+4+4). Each array must hold
	''' exactly SizeConst elements when StructureToPtr runs, which is why the public AsString
	''' assigns every field before marshalling.
	''' </summary>
	Private Structure HPStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
			''' <summary>
			''' Filled by QSSHPNET.VBDateToCOMP in the public AsString and read back with
			''' COMPToVBDate in the public FromString; AuditTime pairs VarToCOMP with COMPToVar in
			''' the same way.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

			''' <summary>
			''' Marshals this copy into newly allocated unmanaged memory and copies that block into
			''' a managed array of the same size. ByteArrayToString then maps each byte to one
			''' character, so a 54-byte record becomes a 54-character string. The inner Finally
			''' frees the block even when StructureToPtr or Copy throws.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim HPStructSize As Integer
					HPStructSize = Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim structHandle As IntPtr
					structHandle = Marshal.AllocHGlobal(HPStructSize)
					Try
						Marshal.StructureToPtr(Me, structHandle, True)
						Marshal.Copy(structHandle, byteArray, 0, HPStructSize)
					Finally
						Marshal.FreeHGlobal(structHandle)
					End Try
					AsString = ByteArrayToString(byteArray)
				Catch exc As Exception
					' Every failure is shown in a message box and then rethrown as an
					' ApplicationException with the same text, so the caller still receives the
					' error after the box is dismissed.
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns a new HPStruct parsed from str and leaves this instance unchanged, so the
			''' caller must assign the result, as the public FromString does with sHPInt.
			''' StringToHGlobalAnsi writes one byte per character in the system ANSI code page,
			''' which matches the one-character-per-byte string that AsString produces.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)
					Dim structHandle As IntPtr
					' A shorter str is padded with spaces to one full record (GetSize characters),
					' because PtrToStructure reads that many bytes from this ANSI copy.
					structHandle = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
					Dim retStruct As HPStruct = DirectCast(Marshal.PtrToStructure(structHandle, Me.GetType), HPStruct)
					Marshal.FreeHGlobal(structHandle)
					FromString = retStruct
				Catch exc As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Appends Chr of each byte value, giving exactly one character per byte: bytes 65 and
			''' 32 give "A ". A Nothing array returns spaces as long as the shared HP record.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim strSize As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then Return StrDup(strSize, Space(1))
					Dim sb As StringBuilder = New System.Text.StringBuilder()
					Dim b As Byte
					For Each b In byteArray
						sb.Append(Chr(CInt(b)))
					Next
					ByteArrayToString = sb.ToString()
				Catch exc As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' UnicodeEncoding produces UTF-16, two bytes per character, so "AB" gives four bytes;
			''' this differs from the one-byte-per-character form that AsString and FromString use.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New UnicodeEncoding
					StringToByteArray = encoding.GetBytes(str)
				Catch exc As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function
		End Structure

   ''' <summary>
   ''' QDBI record layout, 67 characters wide (3+2+30+8+8+8+8). Dist is one character wider than in
   ''' HP, and AuditId, AuditDate and AuditTime are eight wide each, so the two layouts cannot be
   ''' read interchangeably.
   ''' </summary>
   Private Structure QDBIStruct
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend Dist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Code() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend NameAbbr() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

			''' <summary>
			''' Uses the same allocate, copy and free sequence as HPStruct.AsString and yields a
			''' 67-character string, one character per marshalled byte.
			''' </summary>
			Friend Function AsString() As String
				Try
					Dim QDBIStructSize As Integer
					QDBIStructSize = Marshal.SizeOf(Me)
					Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
					Dim structHandle As IntPtr
					structHandle = Marshal.AllocHGlobal(QDBIStructSize)
					Try
						Marshal.StructureToPtr(Me, structHandle, True)
						Marshal.Copy(structHandle, byteArray, 0, QDBIStructSize)
					Finally
						Marshal.FreeHGlobal(structHandle)
					End Try
					AsString = ByteArrayToString(byteArray)
				Catch exc As Exception
					MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' Returns the parsed record without altering this instance; the caller stores it back
			''' into sQDBIInt.
			''' </summary>
			Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
					Dim structSize As Integer = Marshal.SizeOf(Me)
					Dim structHandle As IntPtr
					structHandle = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structSize)))
					Dim retStruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(structHandle, Me.GetType), QDBIStruct)
					Marshal.FreeHGlobal(structHandle)
					FromString = retStruct
				Catch exc As Exception
					MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			''' <summary>
			''' For a Nothing array the space-filled result is as long as the QDBI record, 67
			''' characters.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
				Try
					Dim strSize As Integer = Marshal.SizeOf(sQDBIInt)
					If byteArray Is Nothing Then Return StrDup(strSize, Space(1))
					Dim sb As StringBuilder = New System.Text.StringBuilder()
					Dim b As Byte
					For Each b In byteArray
						sb.Append(Chr(CInt(b)))
					Next
					ByteArrayToString = sb.ToString()
				Catch exc As Exception
					MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function

			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				Try
					Dim encoding As New UnicodeEncoding
					StringToByteArray = encoding.GetBytes(str)
				Catch exc As Exception
					MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End Function
		End Structure

        ''' <summary>
        ''' Returns the marshalled width of the Shared staging record for the chosen layout. With
        ''' the widths declared above, this is 67 for QDBI and 54 for any other name.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
			' The name is trimmed and upper-cased first, as in AsString and FromString, so "qdbi"
			' or " QDBI" also selects the QDBI size here.
			If Trim(UCase(DataFormatString)) = "QDBI" Then
				Try
					GetSize = Marshal.SizeOf(sQDBIInt)
				Catch exc As Exception
					MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			Else
				Try
					GetSize = Marshal.SizeOf(sHPInt)
				Catch exc As Exception
					MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
					Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
				End Try
			End If
		End Function

        ''' <summary>
        ''' Writes every field of the staging record before marshalling, so no value from an earlier
        ''' call can leak into the result. A field that is Nothing becomes spaces of its full width,
        ''' and other strings are right-padded first. Because sQDBIInt and sHPInt are Shared,
        ''' concurrent calls on any instances write into the same buffer.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements IMasterfileRetriever.AsString

            Dim tmpField As String

            tmpField = Trim(UCase(DataFormatString))
            If tmpField = "QDBI" Then
                Try
                    With sQDBIInt
                        If Not Dist Is Nothing Then
                            ' The QDBI Dist is three wide and goes through InflateString with "0".
                            ' The two-wide HP Dist only goes through VBStrToHPStr. FromString
                            ' reduces the QDBI value to two characters again with DeflateString.
                            .Dist = QSSHPNET.InflateString(Dist.PadRight(3), 3, "0", False)
                        Else
                            .Dist = QSSHPNET.InflateString(Space(3), 3, "0", False)
                        End If
                        If Not Code Is Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Name Is Nothing Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not NameAbbr Is Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not AuditId Is Nothing Then
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        ' These values are read back in FromString's QDBI branch by
                        ' HPUnsignedNumToVBDate and HPUnsignedNumToVar. Unlike the string fields,
                        ' they get no Nothing check.
                        .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0)
                        AsString = sQDBIInt.AsString
                    End With
                Catch exc As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            Else
                Try
                    With sHPInt
                        If Not Dist Is Nothing Then
                            .Dist = QSSHPNET.VBStrToHPStr(Dist.PadRight(2), 2)
                        Else
                            .Dist = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Code Is Nothing Then
                            .Code = QSSHPNET.VBStrToHPStr(Code.PadRight(2), 2)
                        Else
                            .Code = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not Name Is Nothing Then
                            .Name = QSSHPNET.VBStrToHPStr(Name.PadRight(30), 30)
                        Else
                            .Name = QSSHPNET.VBStrToHPStr(Space(30), 30)
                        End If
                        If Not NameAbbr Is Nothing Then
                            .NameAbbr = QSSHPNET.VBStrToHPStr(NameAbbr.PadRight(8), 8)
                        Else
                            .NameAbbr = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        If Not AuditId Is Nothing Then
                            ' The HP AuditId is four wide, compared with eight in QDBI, so the
                            ' value is padded to 4 and passed to VBStrToHPStr with that width.
                            .AuditId = QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        ' The HP branch uses the COMP converters, and FromString's HP branch reads
                        ' their output with COMPToVBDate and COMPToVar.
                        .AuditDate = QSSHPNET.VBDateToCOMP(AuditDate)
                        .AuditTime = QSSHPNET.VarToCOMP(AuditTime, 8, 0)
                        AsString = sHPInt.AsString
                    End With
                Catch exc As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in public AsString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Parses str into the Shared staging record of the chosen layout. It then copies each
        ''' staged field into a new M_BARG_UNIT, converted back to a string, date or number, and
        ''' returns it without modifying this instance. The format name must match the one passed to
        ''' AsString, because the widths differ: a 67-character QDBI record read as HP is cut to its
        ''' first 54 characters, and its fields shift out of place.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As M_BARG_UNIT
            Try
                Dim retStruct As M_BARG_UNIT = New M_BARG_UNIT(Nothing)
                Dim tmpField As String

                tmpField = Trim(UCase(DataFormatString))
                If tmpField = "QDBI" Then
                    sQDBIInt = sQDBIInt.FromString(str)
                    With retStruct
                        ' DeflateString narrows the three-character QDBI Dist to width 2, the same
                        ' width the HP branch reads.
                        .Dist = QSSHPNET.DeflateString(sQDBIInt.Dist, 2, "0", True)
                        .Code = QSSHPNET.HPStrToVBStr(sQDBIInt.Code)
                        .Name = QSSHPNET.HPStrToVBStr(sQDBIInt.Name)
                        .NameAbbr = QSSHPNET.HPStrToVBStr(sQDBIInt.NameAbbr)
                        .AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        .AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        .AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    End With
                Else
                    sHPInt = sHPInt.FromString(str)
                    With retStruct
                        .Dist = QSSHPNET.HPStrToVBStr(sHPInt.Dist)
                        .Code = QSSHPNET.HPStrToVBStr(sHPInt.Code)
                        .Name = QSSHPNET.HPStrToVBStr(sHPInt.Name)
                        .NameAbbr = QSSHPNET.HPStrToVBStr(sHPInt.NameAbbr)
                        .AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        .AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        .AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                    End With
                End If
                FromString = retStruct
            Catch exc As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>M_BARG_UNIT.  message>" & exc.Message.ToString & "<stacktrace>" & exc.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the text always comes from this instance's fields through
        ''' AsString and the given format name.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new value from FromString, boxed as IMasterfileRetriever; this instance
        ''' keeps its own fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), IMasterfileRetriever)
        End Function
    End Structure

	' *********************************************************************
    Partial Public Structure M_BOARD_DATES
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public MbdDiNo As String
        Public MbdYrNo As String
        ''' <summary>
        ''' An upper bound of 49 gives 50 dates, at indexes 0 to 49.
        ''' </summary>
        ''' <summary>
        ''' VBFixedArray(49) sets an upper bound of 49, which gives 50 slots numbered 0 to 49, one
        ''' for each field MbdBoardDate_1 to _50. FromString writes index 0 through 49, so the array
        ''' must already hold 50 elements when it is filled.
        ''' </summary>
        <ArraySize(49), VBFixedArray(49)> Public MbdBoardDate() As DateTime
        Public MbdAuditId As String
        Public MbdAuditDate As DateTime
        Public MbdAuditTime As Integer

        ''' <summary>
        ''' GetSize reads the marshalled size of these records. They are Shared, so every
        ''' M_BOARD_DATES instance uses the same pair.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes an argument
        ''' it never reads. It allocates Tag, ExtraData and the 50-slot MbdBoardDate. A value
        ''' created with the default New M_BOARD_DATES() leaves all three as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Me.Tag = New Object
            Me.ExtraData = New Dictionary(Of String, Object)
            ReDim Me.MbdBoardDate(49)
        End Sub

        ''' <summary>
        ''' Uses the same choice as M_BARG_UNIT.GetSize. A trimmed, upper-cased "QDBI" returns the
        ''' size of this structure's sQDBIInt, and any other name returns the size of its sHPInt.
        ''' Failures are shown in a message box and rethrown as an ApplicationException.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch exc As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_BOARD_DATES.  message>" + exc.Message.ToString + "<stacktrace>" + exc.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure


End Class
