' Converts enrollment records into fixed-width text in one of two layouts, chosen by a format
' name, and reads QDBI-layout text back into a structure. D_ENROLLMENT.AsString copies its public
' fields into a shared layout instance, either QDBI or the HP default, through QSSHPNET conversion
' calls. It then returns that instance's own AsString. GetSize reports the marshaled length of the
' same layout, and QDBIStruct.FromString does the reverse by reading a padded string's ANSI bytes
' into a new QDBIStruct through unmanaged memory. On failure, each method shows a message box and
' then throws an ApplicationException carrying the original message and stack trace.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class BDEVOL



#Region "Partial Structures"


       Partial Public Structure D_BUDGET_ACTION
		Implements IMasterfileRetriever


           Partial Private Structure QDBIStruct

				''' <summary>
				'''	Parses a fixed width string into a new instance of this structure.  Doesn't do the whole string, only
				'''	what would be parsed by this structure.
				''' </summary>
				''' <param name="str">The string containing the fixed width data within.</param>
				''' <remarks>A string shorter than the structure is first padded with spaces to its full length.  
				'''	If this string doesn't get parsed well, check the passed in string length.</remarks>
				Friend Function FromString(ByVal str As String) As QDBIStruct
					Try
                           ' Marshal.SizeOf on the boxed structure gives its marshaled byte
                           ' length, which is both the padding target and the number of bytes
                           ' PtrToStructure reads. For a size of 100, a 60-character input gets 40
                           ' spaces appended, while a 120-character input is left as it is,
                           ' because PadRight never shortens a string.
                           Dim mySize As Integer = Marshal.SizeOf(Me)
                           ' StringToHGlobalAnsi copies the string into unmanaged memory as one
                           ' ANSI byte per character, so the structure is read from those bytes
                           ' rather than from the managed string. A shorter string is first
                           ' padded with spaces to the structure's marshaled size.
                           Dim myPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(mySize)))
                           ' PtrToStructure builds a new boxed QDBIStruct from the unmanaged bytes
                           ' and Me is left unchanged, so the parsed record exists only in the
                           ' returned value.
                           Dim myObject As QDBIStruct = CType(Marshal.PtrToStructure(myPointer, Me.GetType), QDBIStruct)
                           ' The unmanaged copy is released only after PtrToStructure has
                           ' finished, because the structure is read directly from that memory.
                           Marshal.FreeHGlobal(myPointer)
                           FromString = myObject
					Catch myEx As Exception
					MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
						Throw New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
					End Try
				End Function

				''' <summary>
				''' Each byte becomes one character through Chr, so an array of n bytes gives a
				''' string of n characters. A Nothing array instead gives a run of spaces as long as
				''' the marshaled QDBI layout.
				''' </summary>
				Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
					Try
                           ' The layout length is used only to size the all-space result for a
                           ' Nothing array.
                           Dim myMaxLen As Integer = Marshal.SizeOf(sQDBIInt)
                           If byteArray Is Nothing Then
                               Return New String(CChar(Space(1)), myMaxLen)
                           End If
                           Dim myStringBuilder As New StringBuilder
                           For Each myByte As Byte In byteArray
                               ' For byte values above 127, Chr maps through the current ANSI code
                               ' page, so those characters depend on the machine's settings.
                               myStringBuilder.Append(Chr(myByte))
                           Next
                           ByteArrayToString = myStringBuilder.ToString()
                       Catch myEx As Exception
                           MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                           Throw New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       End Try
                   End Function

                   ''' <summary>
                   ''' UnicodeEncoding writes two bytes per character in UTF-16 little-endian order,
                   ''' so "AB" yields four bytes, unlike the one byte per character read by
                   ''' FromString.
                   ''' </summary>
                   Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                       Try
                           Dim enc As New System.Text.UnicodeEncoding()
                           Return enc.GetBytes(str)
                       Catch myEx As Exception
                           MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                           Throw New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_BUDGET_ACTION.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       End Try
                   End Function

               End Structure

		End Structure


       Partial Public Structure D_ENROLLMENT
           Implements IMasterfileRetriever

           ''' <summary>
           ''' Tag, ExtraData and IsDirty are not read or written by the serialization in this file.
           ''' </summary>
           Public Tag As Object
           Public ExtraData As Dictionary(Of String, Object)
           Public IsDirty As Boolean
           ''' <summary>
           ''' DiNo is written to three positions in the QDBI layout and two in the HP layout.
           ''' </summary>
           Public DiNo As String
           ''' <summary>
           ''' YrNo goes through VBStrToQDBIYear at four characters for QDBI, and is kept as a plain
           ''' two-position string for HP.
           ''' </summary>
           Public YrNo As String
           Public Model As String
           Public SiNo As Integer
           ''' <summary>
           ''' After the constructor runs, this holds 14 values at indices 0 to 13. AsString sends
           ''' index n to the field Enrollment_(n+1).
           ''' </summary>
           <ArraySize(13)> _
           Public Enrollment() As Integer
           ''' <summary>
           ''' AuditId takes eight positions in the QDBI layout and four in the HP layout.
           ''' </summary>
           Public AuditId As String
           ''' <summary>
           ''' The QDBI layout converts AuditDate with VBDateToHPUnsignedNum, and the HP layout
           ''' converts it with VBDateToCOMP.
           ''' </summary>
           Public AuditDate As DateTime
           Public AuditTime As Integer

           ''' <summary>
           ''' Both layout instances are shared by every D_ENROLLMENT. AsString sets the fields it
           ''' writes afresh on each call, then reads the whole instance back through its AsString.
           ''' </summary>
           Private Shared sHPInt As New HPStruct()
           Private Shared sQDBIInt As New QDBIStruct()

           ''' <summary>
           ''' A VB structure cannot declare a parameterless constructor, so the dummy argument
           ''' exists only to allow one that allocates the reference fields. A value made with New
           ''' D_ENROLLMENT() leaves Enrollment as Nothing, so AsString then fails at Enrollment(0)
           ''' and throws an ApplicationException.
           ''' </summary>
           Public Sub New(ByVal dummy As String)
               Tag = New Object()
               ExtraData = New Dictionary(Of String, Object)()
               ' ReDim with 13 sets the upper bound, not the count, which gives 14 elements to
               ' match Enrollment_1 through Enrollment_14.
               ReDim Enrollment(13)
           End Sub

           Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
               ' Like AsString, this trims and upper-cases first, so "qdbi" or " QDBI" gets
               ' the QDBI size here and the QDBI layout from AsString. Nothing gets the HP
               ' size in both.
               If Trim(UCase(DataFormatString)) = "QDBI" Then
                   Try
                       ' The size comes from the shared layout instance rather than from a record,
                       ' so it needs no populated D_ENROLLMENT.
                       GetSize = Marshal.SizeOf(sQDBIInt)
                   Catch myEx As Exception
                       MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       Throw New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                   End Try
               Else
                   Try
                       ' Any name that is not QDBI after trimming and upper-casing lands here and
                       ' gets the HP layout size.
                       GetSize = Marshal.SizeOf(sHPInt)
                   Catch myEx As Exception
                       MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       Throw New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                   End Try
               End If
           End Function

           ''' <summary>
           ''' Format matching ignores case and surrounding spaces, and splits the same way as
           ''' GetSize: "QDBI" selects that layout, and everything else falls to the HP branch.
           ''' </summary>
           Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
               Select Case Trim(UCase(DataFormatString))
                   Case "QDBI"
                       Try
                           With sQDBIInt
                               ' Each string field is padded with PadRight before conversion,
                               ' which never shortens. A longer value therefore reaches the
                               ' converter at full length, and a Nothing value is replaced by
                               ' spaces of the branch's width.
                               If DiNo IsNot Nothing Then
                                   ' InflateString is called with width 3 and the "0" argument for
                                   ' this layout's district position.
                                   .DiNo = CType(QSSHPNET.InflateString(DiNo.PadRight(3), 3, "0", False), Char())
                               Else
                                   .DiNo = CType(QSSHPNET.InflateString(Space(3), 3, "0", False), Char())
                               End If
                               If YrNo IsNot Nothing Then
                                   ' The "XXXX" argument is passed along with the four-character
                                   ' padded year to VBStrToQDBIYear.
                                   .YrNo = CType(QSSHPNET.VBStrToQDBIYear(YrNo.PadRight(4), "XXXX"), Char())
                               Else
                                   .YrNo = CType(QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX"), Char())
                               End If
                               If Model IsNot Nothing Then
                                   ' Model is padded to one character here and passed with a width
                                   ' argument of 2.
                                   .Model = CType(QSSHPNET.VBStrToHPStr(Model.PadRight(1), 2), Char())
                               Else
                                   .Model = CType(QSSHPNET.VBStrToHPStr(Space(1), 2), Char())
                               End If
                               ' SiNo and each of the fourteen Enrollment values go through
                               ' VarToHPUnsignedNum with the arguments 6 and 0, the same as in the
                               ' HP branch.
                               .SiNo = CType(QSSHPNET.VarToHPUnsignedNum(SiNo, 6, 0), Char())
                               ' Array index 0 fills Enrollment_1, and the pattern continues up to
                               ' index 13, which fills Enrollment_14.
                               .Enrollment_1 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(0), 6, 0), Char())
                               .Enrollment_2 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(1), 6, 0), Char())
                               .Enrollment_3 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(2), 6, 0), Char())
                               .Enrollment_4 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(3), 6, 0), Char())
                               .Enrollment_5 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(4), 6, 0), Char())
                               .Enrollment_6 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(5), 6, 0), Char())
                               .Enrollment_7 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(6), 6, 0), Char())
                               .Enrollment_8 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(7), 6, 0), Char())
                               .Enrollment_9 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(8), 6, 0), Char())
                               .Enrollment_10 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(9), 6, 0), Char())
                               .Enrollment_11 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(10), 6, 0), Char())
                               .Enrollment_12 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(11), 6, 0), Char())
                               .Enrollment_13 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(12), 6, 0), Char())
                               .Enrollment_14 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(13), 6, 0), Char())
                               If AuditId IsNot Nothing Then
                                   ' AuditId is padded to eight characters and converted at width
                                   ' 8 for this layout.
                                   .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(8), 8), Char())
                               Else
                                   .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                               End If
                               ' In this layout, date and time both go through unsigned-number
                               ' converters, and AuditTime uses width 8.
                               .AuditDate = CType(QSSHPNET.VBDateToHPUnsignedNum(AuditDate), Char())
                               .AuditTime = CType(QSSHPNET.VarToHPUnsignedNum(AuditTime, 8, 0), Char())
                           End With
                           ' The record text comes from the layout structure's own AsString, built
                           ' only after all fields above have been assigned.
                           AsString = sQDBIInt.AsString()
                       Catch myEx As Exception
                           MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                           Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       End Try
                   ' The HP layout is the fallback for every format name other than QDBI.
                   Case Else
                       Try
                           With sHPInt
                               If DiNo IsNot Nothing Then
                                   ' DiNo, YrNo and Model each take two positions in this layout,
                                   ' all through VBStrToHPStr.
                                   .DiNo = CType(QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2), Char())
                               Else
                                   .DiNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                               End If
                               If YrNo IsNot Nothing Then
                                   .YrNo = CType(QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2), Char())
                               Else
                                   .YrNo = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                               End If
                               If Model IsNot Nothing Then
                                   .Model = CType(QSSHPNET.VBStrToHPStr(Model.PadRight(2), 2), Char())
                               Else
                                   .Model = CType(QSSHPNET.VBStrToHPStr(Space(2), 2), Char())
                               End If
                               ' The numeric conversions match the QDBI branch, using the 6 and 0
                               ' arguments for each value.
                               .SiNo = CType(QSSHPNET.VarToHPUnsignedNum(SiNo, 6, 0), Char())
                               .Enrollment_1 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(0), 6, 0), Char())
                               .Enrollment_2 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(1), 6, 0), Char())
                               .Enrollment_3 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(2), 6, 0), Char())
                               .Enrollment_4 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(3), 6, 0), Char())
                               .Enrollment_5 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(4), 6, 0), Char())
                               .Enrollment_6 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(5), 6, 0), Char())
                               .Enrollment_7 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(6), 6, 0), Char())
                               .Enrollment_8 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(7), 6, 0), Char())
                               .Enrollment_9 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(8), 6, 0), Char())
                               .Enrollment_10 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(9), 6, 0), Char())
                               .Enrollment_11 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(10), 6, 0), Char())
                               .Enrollment_12 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(11), 6, 0), Char())
                               .Enrollment_13 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(12), 6, 0), Char())
                               .Enrollment_14 = CType(QSSHPNET.VarToHPUnsignedNum(Enrollment(13), 6, 0), Char())
                               If AuditId IsNot Nothing Then
                                   ' AuditId is padded to four characters and converted at width 4
                                   ' in this layout.
                                   .AuditId = CType(QSSHPNET.VBStrToHPStr(AuditId.PadRight(4), 4), Char())
                               Else
                                   .AuditId = CType(QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                               End If
                               ' In the HP layout, AuditDate and AuditTime use the COMP
                               ' converters, with AuditTime passed 8 and 0.
                               .AuditDate = CType(QSSHPNET.VBDateToCOMP(AuditDate), Char())
                               .AuditTime = CType(QSSHPNET.VarToCOMP(AuditTime, 8, 0), Char())
                           End With
                           ' The shared HP instance now holds this record's values and produces
                           ' the fixed-width text.
                           AsString = sHPInt.AsString()
                       Catch myEx As Exception
                           ' Failures in either branch show the same message text, so the stack
                           ' trace is what tells the QDBI and HP branches apart.
                           MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                           Throw New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_ENROLLMENT.  message>" & myEx.Message.ToString() & "<stacktrace>" & myEx.StackTrace.ToString())
                       End Try
               End Select
           End Function

       End Structure


#End Region

   End Class
