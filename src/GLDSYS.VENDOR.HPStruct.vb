' Converts a vendor record between a fixed-width string and the VENDOR structure's fields. The
' private HPStruct mirrors the raw record: its FromString marshals a space-padded ANSI string into
' its char arrays, and its AsString marshals them back out, one byte per character, through
' ByteArrayToString. The public FromString chooses a layout from DataFormatString and parses the
' string into the sQDBIInt or sHPInt field. It then copies each raw field into a new VENDOR
' through QSSHPNET converters. The IMasterfileRetriever members route interface calls to these
' conversions, and every conversion shows a message box and rethrows as ApplicationException on
' failure.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class GLDSYS

	Partial Public Structure VENDOR
Implements TELTANORNetBase.IMasterfileRetriever
        '***  Acu Redef Not Supported in .Net***
        '***  Acu Redef Not Supported in .Net***
        ''' <summary>
        ''' Field order and each SizeConst fix the byte offset of every field in the fixed-width
        ''' record, so moving or resizing one shifts all later fields. With the default ANSI
        ''' marshaling each Char takes one byte, and these widths add up to 544 bytes.
        ''' </summary>
        Private Structure HPStruct
			''' <summary>
			''' Dist holds byte offsets 0–1, No holds 2–7 and DiNo holds 8–9, so Name starts at
			''' offset 10 and runs to 39. Later offsets keep accumulating the same way, for example
			''' TermsPcnt at 424–425 and Rfu at 528–543.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend Dist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)>  Friend No() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend DiNo() As Char
            '***  Acu Redef Not Supported in .Net***
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Name() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Addr3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend City() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend State() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Zip() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Rname() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Raddr3() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=18)> Friend Rcity() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend Rstate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend Rzip() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend Ve1099Flag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend HoldPymt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend IdNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Ve1099Name() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend Deleted() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend Ve1099Preset() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=20)> Friend Contact() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>  Friend PhoneAc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>  Friend PhoneNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend Comment() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend Rating() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend TermsTime() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend TermsPcnt() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend AsDist() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend AsName() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend AsExtension() As Char
			''' <summary>
			''' The two rate fields are stored side by side here, but the public FromString copies
			''' them into rObj.UTaxRate(0) and rObj.UTaxRate(1).
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend UTaxRate_1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend UTaxRate_2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend UTOb1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend UTSo1() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend UTOb2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend UTSo2() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)>  Friend RevCashOb() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend VendorType() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend Category() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)>  Friend FaxAc() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=7)>  Friend FaxNo() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend DateUsed() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend AuditDate() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend AuditId() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)>  Friend AuditTime() As Char
			''' <summary>
			''' Ssn0 and Ssn are adjacent, 1 + 9 bytes at offsets 515–524. Only the default branch
			''' of the public FromString copies Ssn0; the QDBI branch reads Ssn alone.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend Ssn0() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)>  Friend Ssn() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend MsgFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>  Friend UtDftFlag() As Char
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)>  Friend ShipPct() As Char
			''' <summary>
			''' Rfu closes the record at offset 528 with 16 bytes, bringing the total to 544. Only
			''' the default branch of the public FromString copies it.
			''' </summary>
			<MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend Rfu() As Char
			Friend Function AsString() As String
				Try 

					' Length and the size of B both come from Marshal.SizeOf(Me), so the unmanaged
					' buffer and the byte array match exactly and the copy below fills B
					' completely.
					Dim Length As Integer = Marshal.SizeOf(Me)

					Dim B(Marshal.SizeOf(Me) - 1) As Byte

					Dim ptr As IntPtr = Marshal.AllocHGlobal(Length)

					Try
						' Writes each char array into the buffer as ANSI bytes at the offsets
						' fixed by the field order.
						Marshal.StructureToPtr(Me, ptr, True)

						Marshal.Copy(ptr, B, 0, Length)

					Finally
						' The Finally frees the unmanaged buffer even when StructureToPtr or Copy
						' throws, so a failed conversion does not keep the allocation.
						Marshal.FreeHGlobal(ptr)
					End Try

					' B is never Nothing here, so ByteArrayToString maps each of the Length bytes
					' to one character. A 544-byte record therefore yields a 544-character string.
					AsString = ByteArrayToString(B)

				Catch ex As Exception

					' The user sees the message box before the exception is raised. The new
					' ApplicationException carries only the original message and stack trace as
					' text, not the original exception object.
					MsgBox("Error in Internal AsString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

					Throw New ApplicationException("Error in Internal AsString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try

			End Function
			''' <summary>
			''' Returns a new HPStruct rather than changing Me; callers must assign the result, as
			''' the public FromString does with sHPInt.
			''' </summary>
			Friend Function FromString(ByVal str As String) As HPStruct
				Try

					Dim RType As HPStruct
					' Length is the marshaled size of HPStruct, which is also the number of bytes
					' PtrToStructure reads from the buffer.
					Dim Length As Integer = Marshal.SizeOf(Me)

					' StringToHGlobalAnsi writes one byte per character plus a terminating null.
					' PtrToStructure then reads the full structure size from that buffer, so a
					' shorter str is first padded with spaces to that many characters.
					Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Length)))
					' PtrToStructure copies the buffer into a new boxed HPStruct. Any characters
					' past Length in a longer str are ignored, because PadRight never truncates.
					Dim ss = Marshal.PtrToStructure(ptr, Me.GetType())

					' A Nothing str makes StringToHGlobalAnsi return a zero pointer, and
					' PtrToStructure then returns Nothing. In that case the result is a default
					' HPStruct whose arrays are all Nothing.
					RType = If(ss Is Nothing, New HPStruct, DirectCast(ss, HPStruct))

					' The buffer can be freed here because ss already holds a managed copy of its
					' contents.
					Marshal.FreeHGlobal(ptr)

					' The result is assigned only after the buffer is freed, so the Catch path
					' never returns a partial record.
					FromString = RType

				Catch ex As Exception

					MsgBox("Error in Internal FromString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

					Throw New ApplicationException("Error in Internal FromString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

				End Try
			End Function
			''' <summary>
			''' Builds one character per byte, the inverse of the ANSI packing that
			''' StringToHGlobalAnsi performs in FromString.
			''' </summary>
			Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
				'generic method to convert any structure to a formatted string
				'to be used with Assure Replicator.
				Dim RStr As String
				Try
					' lLength is used only for the Nothing case, where the result is a string of
					' spaces as long as the marshaled sHPInt record.
					Dim lLength As Integer = Marshal.SizeOf(sHPInt)
					If byteArray Is Nothing Then
						'create string of white spaces for the length of the structure
						Return New String(CType(Space(1), Char), lLength)
					End If
					Dim sb As New System.Text.StringBuilder
					For Each b As Byte In byteArray
						' Chr maps bytes 0–127 directly to ASCII characters. Bytes 128–255 are
						' mapped through the current ANSI code page, so those characters depend on
						' system settings.
						sb.Append(Chr(b))
					Next
					RStr = sb.ToString
				Catch ex As Exception
					MsgBox("Error in ByteArrayToString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in ByteArrayToString." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
				Return RStr
			End Function
			''' <summary>
			''' Produces bytes in a different layout from AsString's one-byte-per-character record.
			''' </summary>
			Private Shared Function StringToByteArray(ByVal str As String) As Byte()
				'generic method to convert a formatted string to a byte array
				'to be used with Assure Replicator.
				Try
					' UnicodeEncoding emits UTF-16 little-endian, two bytes per character. A
					' 544-character string becomes 1088 bytes.
					Return (New System.Text.UnicodeEncoding).GetBytes(str)
				Catch ex As Exception
					MsgBox("Error in StringToByteArray." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
					Throw New ApplicationException("Error in StringToByteArray." &
		"  Class>GLDSYS and structure>VENDOR." &
		"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
				End Try
			End Function


		End Structure


        ''' <summary>
        ''' Parses a raw vendor string into a new VENDOR. DataFormatString chooses which raw layout
        ''' to use and which QSSHPNET converter handles each field.
        ''' </summary>
        Public Function FromString(str As String, DataFormatString As String) As VENDOR
            'generic method to convert a formatted string to a structure!
            '...plus the DataFormatString allows for a Assure-version-independent conversion.   
            Try
                ' Any field that the chosen branch does not assign keeps the value given by New
                ' VENDOR(Nothing).
                Dim rObj As New VENDOR(Nothing)

                ' Case and surrounding spaces are ignored, so " qdbi " selects the QDBI branch.
                ' Any other value, including an empty one, falls to Case Else.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"        'new method with independent conversion of data types
                        ' Each call overwrites the sQDBIInt field, and the copies below read from
                        ' that field right away.
                        sQDBIInt = sQDBIInt.FromString(str)


                        ' In this branch both Dist and DiNo are built from the sQDBIInt.Dist
                        ' characters through DeflateString.
                        rObj.Dist = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        rObj.No = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.No))
                        '***  Acu Redef Not Supported in .Net***
                        rObj.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.Dist), 2, "0", True)
                        '***  Acu Redef Not Supported in .Net***
                        rObj.Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Name))
                        rObj.Addr1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Addr1))
                        rObj.Addr2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Addr2))
                        rObj.Addr3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Addr3))
                        rObj.City = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.City))
                        rObj.State = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.State))
                        rObj.Zip = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Zip))
                        rObj.Rname = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rname))
                        rObj.Raddr1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Raddr1))
                        rObj.Raddr2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Raddr2))
                        rObj.Raddr3 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Raddr3))
                        rObj.Rcity = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rcity))
                        rObj.Rstate = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rstate))
                        rObj.Rzip = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rzip))
                        rObj.Ve1099Flag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ve1099Flag))
                        rObj.HoldPymt = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.HoldPymt))
                        rObj.IdNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.IdNo))
                        rObj.Ve1099Name = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ve1099Name))
                        rObj.Deleted = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Deleted))
                        rObj.Ve1099Preset = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ve1099Preset))
                        rObj.Contact = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Contact))
                        rObj.PhoneAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PhoneAc))
                        rObj.PhoneNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.PhoneNo))
                        rObj.Comment = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Comment))
                        rObj.Rating = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Rating))
                        rObj.TermsTime = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TermsTime))
                        ' Numeric fields in this branch go through QDBISignedNumToVar and are then
                        ' converted with CDbl. The two rate fields below pass 4 where the default
                        ' branch passes 3.
                        rObj.TermsPcnt = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TermsPcnt), 2))
                        rObj.UTaxRate(0) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UTaxRate_1), 4))
                        rObj.UTaxRate(1) = CDbl(QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.UTaxRate_2), 4))
                        rObj.UTOb1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UTOb1))
                        rObj.UTSo1 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UTSo1))
                        rObj.UTOb2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UTOb2))
                        rObj.UTSo2 = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UTSo2))
                        rObj.RevCashOb = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.RevCashOb))
                        rObj.VendorType = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.VendorType))
                        rObj.Category = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Category))
                        rObj.FaxAc = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaxAc))
                        rObj.FaxNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.FaxNo))
                        ' Date fields in this branch use HPUnsignedNumToVBDate, while the default
                        ' branch uses COMPToVBDate.
                        rObj.DateUsed = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateUsed))
                        rObj.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.AuditDate))
                        rObj.AuditId = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AuditId))
                        ' AuditTime goes through HPUnsignedNumToVar with 0 and is then converted
                        ' with CInt. A value outside the Integer range makes CInt throw, which
                        ' ends up in the Catch below.
                        rObj.AuditTime = CInt(QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.AuditTime), 0))
                        rObj.Ssn = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Ssn))
                        rObj.MsgFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.MsgFlag))
                        rObj.UtDftFlag = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.UtDftFlag))
                        rObj.ShipPct = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.ShipPct))

                    ' Unlike the QDBI branch, this branch also copies AsDist, AsName, AsExtension,
                    ' Ssn0 and Rfu.
                    Case Else     'original method. Default is our current or active version of data! 

                        ' Each call overwrites the sHPInt field with the record parsed from str.
                        ' The lines below read from that field.
                        sHPInt = sHPInt.FromString(str)

                        ' Here Dist and DiNo each come from their own raw field through
                        ' HPStrToVBStr.
                        rObj.Dist = QSSHPNET.HPStrToVBStr(New String(sHPInt.Dist))
                        rObj.No = QSSHPNET.HPStrToVBStr(New String(sHPInt.No))
                        '***  Acu Redef Not Supported in .Net***
                        rObj.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                        '***  Acu Redef Not Supported in .Net***
                        rObj.Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Name))
                        rObj.Addr1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Addr1))
                        rObj.Addr2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Addr2))
                        rObj.Addr3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Addr3))
                        rObj.City = QSSHPNET.HPStrToVBStr(New String(sHPInt.City))
                        rObj.State = QSSHPNET.HPStrToVBStr(New String(sHPInt.State))
                        rObj.Zip = QSSHPNET.HPStrToVBStr(New String(sHPInt.Zip))
                        rObj.Rname = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rname))
                        rObj.Raddr1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Raddr1))
                        rObj.Raddr2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Raddr2))
                        rObj.Raddr3 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Raddr3))
                        rObj.Rcity = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rcity))
                        rObj.Rstate = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rstate))
                        rObj.Rzip = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rzip))
                        rObj.Ve1099Flag = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ve1099Flag))
                        rObj.HoldPymt = QSSHPNET.HPStrToVBStr(New String(sHPInt.HoldPymt))
                        rObj.IdNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.IdNo))
                        rObj.Ve1099Name = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ve1099Name))
                        rObj.Deleted = QSSHPNET.HPStrToVBStr(New String(sHPInt.Deleted))
                        rObj.Ve1099Preset = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ve1099Preset))
                        rObj.Contact = QSSHPNET.HPStrToVBStr(New String(sHPInt.Contact))
                        rObj.PhoneAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.PhoneAc))
                        rObj.PhoneNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.PhoneNo))
                        rObj.Comment = QSSHPNET.HPStrToVBStr(New String(sHPInt.Comment))
                        rObj.Rating = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rating))
                        rObj.TermsTime = QSSHPNET.HPStrToVBStr(New String(sHPInt.TermsTime))
                        ' TermsPcnt and the numeric fields after it are decoded with COMPToVar and
                        ' then converted with CDbl or CInt.
                        rObj.TermsPcnt = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.TermsPcnt), 2))
                        rObj.AsDist = QSSHPNET.HPStrToVBStr(New String(sHPInt.AsDist))
                        rObj.AsName = QSSHPNET.HPStrToVBStr(New String(sHPInt.AsName))
                        rObj.AsExtension = QSSHPNET.HPStrToVBStr(New String(sHPInt.AsExtension))
                        ' The rate fields pass 3 to COMPToVar, where the QDBI branch passes 4 to
                        ' its own converter.
                        rObj.UTaxRate(0) = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.UTaxRate_1), 3))
                        rObj.UTaxRate(1) = CDbl(QSSHPNET.COMPToVar(New String(sHPInt.UTaxRate_2), 3))
                        rObj.UTOb1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UTOb1))
                        rObj.UTSo1 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UTSo1))
                        rObj.UTOb2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UTOb2))
                        rObj.UTSo2 = QSSHPNET.HPStrToVBStr(New String(sHPInt.UTSo2))
                        rObj.RevCashOb = QSSHPNET.HPStrToVBStr(New String(sHPInt.RevCashOb))
                        rObj.VendorType = QSSHPNET.HPStrToVBStr(New String(sHPInt.VendorType))
                        rObj.Category = QSSHPNET.HPStrToVBStr(New String(sHPInt.Category))
                        rObj.FaxAc = QSSHPNET.HPStrToVBStr(New String(sHPInt.FaxAc))
                        rObj.FaxNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.FaxNo))
                        ' Both dates are decoded from their 4-character raw fields with
                        ' COMPToVBDate.
                        rObj.DateUsed = QSSHPNET.COMPToVBDate(New String(sHPInt.DateUsed))
                        rObj.AuditDate = QSSHPNET.COMPToVBDate(New String(sHPInt.AuditDate))
                        rObj.AuditId = QSSHPNET.HPStrToVBStr(New String(sHPInt.AuditId))
                        ' CInt throws if COMPToVar returns a value outside the Integer range, and
                        ' the Catch below turns that into an ApplicationException.
                        rObj.AuditTime = CInt(QSSHPNET.COMPToVar(New String(sHPInt.AuditTime), 0))
                        rObj.Ssn0 = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ssn0))
                        rObj.Ssn = QSSHPNET.HPStrToVBStr(New String(sHPInt.Ssn))
                        rObj.MsgFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.MsgFlag))
                        rObj.UtDftFlag = QSSHPNET.HPStrToVBStr(New String(sHPInt.UtDftFlag))
                        rObj.ShipPct = QSSHPNET.HPStrToVBStr(New String(sHPInt.ShipPct))
                        rObj.Rfu = QSSHPNET.HPStrToVBStr(New String(sHPInt.Rfu))
                End Select

                ' The result is a new VENDOR. Me is left unchanged apart from the sHPInt or
                ' sQDBIInt field assigned above.
                FromString = rObj

            Catch ex As Exception

                ' Exceptions from the QSSHPNET converters and the private FromString are reported
                ' here, after their own message box when they came from the private FromString.
                MsgBox("Error in Public FromString." &
					"  Class>GLDSYS and structure>VENDOR." &
					"  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                Throw New ApplicationException("Error in Public FromString." &
        "  Class>GLDSYS and structure>VENDOR." &
        "  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try
        End Function

        ''' <summary>
        ''' The obj parameter is not read; the text is produced from this instance through
        ''' AsString(DataFormatString).
        ''' </summary>
        Public Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' VENDOR is a structure, so CType boxes the parsed copy when returning it as the
        ''' interface.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return CType(Me.FromString(str, DataFormatString), TELTANORNetBase.IMasterfileRetriever)
        End Function


    End Structure

End Class
