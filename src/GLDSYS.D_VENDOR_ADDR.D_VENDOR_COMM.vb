' Converts vendor records between a structure with typed fields and fixed-width record strings,
' using one of two layouts picked by a format name: "QDBI", or the HP layout for any other name.
' Public AsString pads each field, converts it through QSSHPNET and writes it into a shared
' private layout structure, whose AsString produces the string. FromString goes the other way: it
' parses the string into that shared structure and converts each character array back into a new
' record. The two shared layout instances are the only state, and every conversion on any instance
' overwrites them. The whole file compiles only when DOTNETVER is at least "0400".
#If DOTNETVER >= "0400" Then
Imports System
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS
    Partial Public Structure D_VENDOR_ADDR
        Implements IMasterfileRetriever
'modify HPStruct			
			Partial Private Structure HPStruct
				''' <summary>
				''' Marshals Me into a new unmanaged block of exactly Marshal.SizeOf bytes, copies
				''' that block into a byte array and turns each byte into one character, so the
				''' string is as long as the record.
				''' </summary>
				Friend Function AsString() As String
					Try
		            '* GET RECORD LENGTH
	                 Dim QSSsizehp As Integer = Marshal.SizeOf(Me)
		            '* MAKE HP BYTE ARRAY
	                 Dim arrS(Marshal.SizeOf(Me) - 1) As Byte
	                 Dim ptS As IntPtr = Marshal.AllocHGlobal(QSSsizehp)
	                 Try
		                 Marshal.StructureToPtr(Me,ptS, True)
		                 Marshal.Copy(ptS, arrS, 0, QSSsizehp)
	                 Finally
		                 ' This runs in Finally, so the unmanaged block is released even when
		                 ' StructureToPtr or Copy throws.
		                 Marshal.FreeHGlobal(ptS)
	                 End Try
		            '* MOVE BYTE ARRAY TO VB STRING
	                 AsString = ByteArrayToString(arrS)

				Catch ex As Exception
				    ' When ByteArrayToString fails, it has already shown its own box and thrown,
				    ' so one failure produces two message boxes with nested text.
				    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					' Whatever the original exception type, callers receive ApplicationException,
					' with the original message and stack trace carried only as text.
					Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
				End Try
				End Function
				 
				''' <summary>
				''' A shorter str is first padded with spaces to the record length, because
				''' PtrToStructure reads the full structure size from the buffer. Me is not
				''' changed; the parsed copy is returned.
				''' </summary>
				Friend Function FromString(ByVal str As String) As HPStruct
				Try
		            '* GET RECORD LENGTH
	                 Dim QSSsizehp As Integer = Marshal.SizeOf(Me)
	                 ' Input longer than the record is not cut, because PtrToStructure reads only
	                 ' the first record-length bytes; StringToHGlobalAnsi writes one byte per
	                 ' character plus a terminating zero.
	                 Dim ptHP As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QSSsizehp)))
	                 ' Fills each char array in declaration order from consecutive bytes, so field
	                 ' boundaries come only from the SizeConst values.
	                 Dim strHP As HPStruct = CType (Marshal.PtrToStructure(ptHP, Me.GetType()),HPStruct)
	                 Marshal.FreeHGlobal(ptHP)
	                 FromString = strHP
				Catch ex As Exception
				    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
				End Try
				End Function

		        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
		         Try
		             Dim QSSsizehp As Integer = Marshal.SizeOf(sHPInt)
		             '* BYTE ARRAY TO VB STRING
		             If byteArray Is Nothing Then
		                ' Space(1) converts to a single space character here, so a Nothing array
		                ' yields a record-length string of spaces.
		                ByteArrayToString = New String(Space(1), QSSsizehp)
		                Exit Function
		            End If
		             Dim outputstring As New System.Text.StringBuilder
		             ' Chr maps each byte to exactly one character, and values above 127 go
		             ' through the thread's ANSI code page, so the output length always equals the
		             ' byte count.
		             For Each byteval As Byte In byteArray
		                 outputstring.Append(Chr(byteval))
		             Next byteval
		             ByteArrayToString = outputstring.ToString()
		         Catch ex As Exception
		             MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
		         End Try
		         Exit Function
		        End Function
 
		        ''' <summary>
		        ''' UnicodeEncoding gives two bytes per character in little-endian order, so "AB"
		        ''' becomes 41 00 42 00. Its output is therefore twice the string length, which is
		        ''' not the inverse of ByteArrayToString.
		        ''' </summary>
		        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
		         Try
		             '* STRING TO BYTE ARRAY
		             Dim encoding As New System.Text.UnicodeEncoding
		             StringToByteArray = encoding.GetBytes(str)
		         Catch ex As Exception
		             MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
		         End Try
		        End Function
			End Structure
'end modify HPStruct			

'modify QDBIStruct			
			Private Structure QDBIStruct
				''' <summary>
				''' With sequential layout and one byte per Char under default ANSI marshaling, the
				''' record is 287 bytes, and each field starts at the sum of the widths above it.
				''' For example, VeaName starts at offset 11 (3+6+2).
				''' </summary>
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend VeaDiNo() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VeaVeNo() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeaAddrNo() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeaName() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeaAddr1() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeaAddr2() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend VeaAddr3() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend VeaCity() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeaState() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend VeaZip() As Char
				''' <summary>
				''' VeaComment occupies offsets 161 to 210, between VeaZip (151-160) and VeaType
				''' (211-212).
				''' </summary>
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeaComment() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VeaType() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend VeaParmData() As Char
				''' <summary>
				''' The three 8-byte audit fields close the record at offsets 263, 271 and 279,
				''' ending at 287.
				''' </summary>
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeaAuditDate() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeaAuditId() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend VeaAuditTime() As Char

				''' <summary>
				''' Follows the same path as HPStruct.AsString; for this layout the result is always
				''' 287 characters.
				''' </summary>
				Friend Function AsString() As String
					Try
		            '* GET RECORD LENGTH
	                 Dim QSSsizehp As Integer = Marshal.SizeOf(Me)
		            '* MAKE HP BYTE ARRAY
	                 Dim arrS(Marshal.SizeOf(Me) - 1) As Byte
	                 Dim ptS As IntPtr = Marshal.AllocHGlobal(QSSsizehp)
	                 Try
		                 Marshal.StructureToPtr(Me,ptS, True)
		                 Marshal.Copy(ptS, arrS, 0, QSSsizehp)
	                 Finally
		                 Marshal.FreeHGlobal(ptS)
	                 End Try
		            '* MOVE BYTE ARRAY TO VB STRING
	                 AsString = ByteArrayToString(arrS)

				Catch ex As Exception
				    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
				End Try
				End Function
				 
				''' <summary>
				''' A shorter str is first padded with spaces to the record length, because
				''' PtrToStructure reads the full structure size from the buffer.
				''' </summary>
				Friend Function FromString(ByVal str As String) As QDBIStruct
				Try
		            '* GET RECORD LENGTH
	                 Dim QSSsizehp As Integer = Marshal.SizeOf(Me)
	                 ' Example: a 101-character input ends exactly at the end of VeaAddr2 (offsets
	                 ' 71-100), and the 186 padding spaces leave VeaAddr3 through VeaAuditTime all
	                 ' blank.
	                 Dim ptHP As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QSSsizehp)))
	                 ' A new value is returned; the structure this is called on keeps its own
	                 ' fields.
	                 Dim strHP As QDBIStruct = CType (Marshal.PtrToStructure(ptHP, Me.GetType()),QDBIStruct)
	                 Marshal.FreeHGlobal(ptHP)
	                 FromString = strHP
				Catch ex As Exception
				    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
				End Try
				End Function

		        Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
		         Try
		             Dim QSSsizequdb As Integer = Marshal.SizeOf(sQDBIInt)
		             '* BYTE ARRAY TO VB STRING
		             If byteArray Is Nothing Then
		                ByteArrayToString = New String(Space(1), QSSsizequdb)
		                Exit Function
		            End If
		             Dim outputstring As New System.Text.StringBuilder
		             For Each byteval As Byte In byteArray
		                 outputstring.Append(Chr(byteval))
		             Next byteval
		             ByteArrayToString = outputstring.ToString()
		         Catch ex As Exception
		             MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
		         End Try
		         Exit Function
		        End Function
 
		        Private Shared Function StringToByteArray(ByVal str As String) As Byte()
		         Try
		             '* STRING TO BYTE ARRAY
		             Dim encoding As New System.Text.UnicodeEncoding
		             StringToByteArray = encoding.GetBytes(str)
		         Catch ex As Exception
		             MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
					Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>D_VENDOR_ADDR.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString )
		         End Try
		        End Function
			End Structure
'end modify QDBIStruct			
	End Structure
    Partial Public Structure D_VENDOR_COMM
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty belong to neither record layout; AsString and FromString
        ''' never read or write them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ''' <summary>
        ''' Any of these string fields may be Nothing, and AsString writes that as spaces of the
        ''' field's width.
        ''' </summary>
        Public VemDist As String
        Public VemNo As String
        Public VemDiNo As String
        Public VemCode As String
        ''' <summary>
        ''' The audit date and time are value types, so they skip the Nothing checks and are always
        ''' converted as they stand.
        ''' </summary>
        Public VemAuditDate As Date
        Public VemAuditId As String
        Public VemAuditTime As Integer

        ''' <summary>
        ''' Every instance shares these scratch layouts, and each AsString or FromString call
        ''' overwrites them; GetSize needs only their marshaled size.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' VB structures cannot declare a parameterless constructor, so this one takes a parameter
        ''' whose value is ignored. A record made without it has Tag and ExtraData as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Any name other than QDBI, blank included, selects the HP layout, matching the branch
        ''' choice in AsString and FromString.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            ' AsString and FromString trim and upper-case the format name. GetSize does the
            ' same, so "qdbi" or " QDBI" gives the QDBI size there and the QDBI layout here.
            Dim strFormat As String = Trim(UCase(DataFormatString))
            ' Each string is padded to its field width before conversion, and Nothing becomes that
            ' many spaces; for example, VemNo "A12" is passed as "A12" followed by three spaces.
            ' Widths differ between layouts: VemDist is 3 here and 2 in HP, and VemAuditId is 8
            ' here and 4 in HP. This branch writes no VemDiNo.
            If strFormat = "QDBI" Then
                Try
                    With sQDBIInt
                        If VemDist IsNot Nothing Then
                            ' Only VemDist goes through InflateString, with width 3 and "0"; the
                            ' other strings use VBStrToHPStr.
                            .VemDist = CType(QSSHPNET.InflateString(VemDist.PadRight(3), 3, "0", False), Char())
                        Else
                            .VemDist = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                        End If
                        If VemNo IsNot Nothing Then
                            .VemNo = CType(QSSHPNET.VBStrToHPStr(VemNo.PadRight(6), 6), Char())
                        Else
                            .VemNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If VemCode IsNot Nothing Then
                            .VemCode = CType(QSSHPNET.VBStrToHPStr(VemCode.PadRight(12), 12), Char())
                        Else
                            .VemCode = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        End If
                        .VemAuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(VemAuditDate), Char())
                        If VemAuditId IsNot Nothing Then
                            .VemAuditId = CType(QSSHPNET.VBStrToHPStr(VemAuditId.PadRight(8), 8), Char())
                        Else
                            .VemAuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        ' VemAuditTime is passed with 8 and 0, the same arguments the HP branch
                        ' gives VarToCOMP.
                        .VemAuditTime = CType(QSSHPNET.VarToHPUnsignedNum(VemAuditTime, 8, 0), Char())
                    End With
                    ' The string is built only after every field is written. A failure midway
                    ' leaves the earlier fields of the shared structure already overwritten.
                    AsString = sQDBIInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' The widths here (2, 6, 2, 12 and 4) match the SizeConst values on the
                    ' HPStruct fields below.
                    With sHPInt
                        If VemDist IsNot Nothing Then
                            .VemDist = CType(QSSHPNET.VBStrToHPStr(VemDist.PadRight(2), 2), Char())
                        Else
                            .VemDist = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If VemNo IsNot Nothing Then
                            .VemNo = CType(QSSHPNET.VBStrToHPStr(VemNo.PadRight(6), 6), Char())
                        Else
                            .VemNo = CType(QSSHPNET.VBStrToHPStr(Space(6), 6), Char())
                        End If
                        If VemDiNo IsNot Nothing Then
                            .VemDiNo = CType(QSSHPNET.VBStrToHPStr(VemDiNo.PadRight(2), 2), Char())
                        Else
                            .VemDiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                        End If
                        If VemCode IsNot Nothing Then
                            .VemCode = CType(QSSHPNET.VBStrToHPStr(VemCode.PadRight(12), 12), Char())
                        Else
                            .VemCode = CType(QSSHPNET.VBStrToHPStr(Space(12), 12), Char())
                        End If
                        ' The HP layout encodes the date and time with VBDateToCOMP and VarToCOMP
                        ' instead of the unsigned-number converters used for QDBI.
                        .VemAuditDate = CType(QSSHPNET.VBDateToCOMP(VemAuditDate), Char())
                        If VemAuditId IsNot Nothing Then
                            .VemAuditId = CType(QSSHPNET.VBStrToHPStr(VemAuditId.PadRight(4), 4), Char())
                        Else
                            .VemAuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        .VemAuditTime = CType(QSSHPNET.VarToCOMP(VemAuditTime, 8, 0), Char())
                    End With
                    AsString = sHPInt.AsString()
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
                    Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' The result is a new record built with the dummy constructor, so it gets a fresh Tag and
        ''' an empty ExtraData, and IsDirty is False. Me is not changed, but the shared layout is.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_VENDOR_COMM
            Try
                Dim newRec As D_VENDOR_COMM = New D_VENDOR_COMM(Nothing)
                Dim strFormat As String = Trim(UCase(DataFormatString))
                If strFormat = "QDBI" Then
                    ' The parsed layout replaces the shared instance before any field is read back
                    ' from it.
                    sQDBIInt = sQDBIInt.FromString(str)
                    newRec.VemDist = QSSHPNET.DeflateString(New String(sQDBIInt.VemDist), 2, "0", True)
                    newRec.VemNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VemNo))
                    newRec.VemDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.VemDist), 2, "0", True)
                    newRec.VemCode = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VemCode))
                    newRec.VemAuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.VemAuditDate))
                    newRec.VemAuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VemAuditId))
                    ' CInt throws OverflowException for a value outside the Integer range, and the
                    ' catch below reports it as ApplicationException.
                    newRec.VemAuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.VemAuditTime), 0))
                Else
                    sHPInt = sHPInt.FromString(str)
                    newRec.VemDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.VemDist))
                    newRec.VemNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VemNo))
                    newRec.VemDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.VemDiNo))
                    newRec.VemCode = QSSHPNET.HPStrToVBStr(New String(sHPInt.VemCode))
                    newRec.VemAuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.VemAuditDate))
                    newRec.VemAuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.VemAuditId))
                    ' The same Integer range limit applies to the time decoded with COMPToVar.
                    newRec.VemAuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.VemAuditTime), 0))
                End If
                FromString = newRec
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString, MsgBoxStyle.OKOnly, Nothing)
                Throw New System.ApplicationException("Error in Public FromString.  Class>GLDSYS and structure>D_VENDOR_COMM.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The string comes from this record's own fields through AsString; obj is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' FromString returns a structure, so returning it as IMasterfileRetriever boxes a copy of
        ''' the new record.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

'modify HPStruct
		    Partial Private Structure HPStruct
				''' <summary>
				''' These fields occupy byte offsets 0 to 33 in order: VemDist at 0, VemNo at 2,
				''' VemDiNo at 8, VemCode at 10, VemAuditDate at 22, VemAuditId at 26 and
				''' VemAuditTime at 30.
				''' </summary>
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VemDist() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend VemNo() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend VemDiNo() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend VemCode() As Char
				''' <summary>
				''' The 4-byte date and time fields receive the output of VBDateToCOMP and VarToCOMP
				''' in AsString and are read back with COMPToVBDate and COMPToVar.
				''' </summary>
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VemAuditDate() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VemAuditId() As Char
				<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend VemAuditTime() As Char
	        End Structure
		'end modify HPStruct

    End Structure

End Class
#End If
