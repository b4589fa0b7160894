Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
   Partial Public Structure M_STA_DEDUCTIONS
      Implements IMasterfileRetriever


      Private Structure QDBIStruct
         '+
         '             0                      Masterfile Record ID
         '             1           MSD-SEQ-NO PIC 9(9).
         '            10           MSD-STA-DED-CODE-1 PIC X(4).
         '            14           MSD-STA-DED-NAME-1 PIC X(12).
         '            26           MSD-STA-DED-REF-NO-1 PIC X(4).
         '            30           MSD-STA-DED-CODE-2 PIC X(4).
         '            34           MSD-STA-DED-NAME-2 PIC X(12).
         '            46           MSD-STA-DED-REF-NO-2 PIC X(4).
         '            50           MSD-STA-DED-CODE-3 PIC X(4).
         '            54           MSD-STA-DED-NAME-3 PIC X(12).
         '            66           MSD-STA-DED-REF-NO-3 PIC X(4).
         '            70           MSD-STA-DED-CODE-4 PIC X(4).
         '            74           MSD-STA-DED-NAME-4 PIC X(12).
         '            86           MSD-STA-DED-REF-NO-4 PIC X(4).
         '            90           MSD-STA-DED-CODE-5 PIC X(4).
         '            94           MSD-STA-DED-NAME-5 PIC X(12).
         '           106           MSD-STA-DED-REF-NO-5 PIC X(4).
         '           110           MSD-STA-DED-CODE-6 PIC X(4).
         '           114           MSD-STA-DED-NAME-6 PIC X(12).
         '           126           MSD-STA-DED-REF-NO-6 PIC X(4).
         '           130           MSD-STA-DED-CODE-7 PIC X(4).
         '           134           MSD-STA-DED-NAME-7 PIC X(12).
         '           146           MSD-STA-DED-REF-NO-7 PIC X(4).
         '           150           MSD-STA-DED-CODE-8 PIC X(4).
         '           154           MSD-STA-DED-NAME-8 PIC X(12).
         '           166           MSD-STA-DED-REF-NO-8 PIC X(4).
         '           170           MSD-STA-DED-CODE-9 PIC X(4).
         '           174           MSD-STA-DED-NAME-9 PIC X(12).
         '           186           MSD-STA-DED-REF-NO-9 PIC X(4).
         '           190           MSD-STA-DED-CODE-10 PIC X(4).
         '           194           MSD-STA-DED-NAME-10 PIC X(12).
         '           206           MSD-STA-DED-REF-NO-10 PIC X(4).
         '           210           MSD-AUDIT-ID PIC X(8).
         '           218           MSD-AUDIT-DATE PIC 9(8).
         '           226           MSD-AUDIT-TIME PIC 9(8).
         '           238   Total Size
         '-
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdSeqNo() As Char 'PIC x9(4)
         ''' <summary>
         ''' Marshaling follows declaration order, not the offsets in the layout comment above:
         ''' sequence number, then all ten codes, then all ten names, then all ten reference
         ''' numbers, then the three audit fields. Reordering these fields changes the string
         ''' AsString builds and the slices FromString reads back.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_1() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_2() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_3() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_4() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_5() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_6() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_7() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_8() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_9() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedCode_10() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_1() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_2() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_3() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_4() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_5() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_6() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_7() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_8() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_9() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend MsdStaDedName_10() As Char 'PIC x9(12)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_1() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_2() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_3() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_4() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_5() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_6() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_7() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_8() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_9() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend MsdStaDedRefNo_10() As Char 'PIC x9(4)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MsdAuditId() As Char 'PIC x9(8)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MsdAuditDate() As Char 'PIC 9(8)
         <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend MsdAuditTime() As Char 'PIC 9(8)

         '+ This function translates the structure into a string to be used by the JAM
         '+ interface.
         Friend Function AsString() As String
            'The marshal api provides a way to copy unmanaged memory to managed memory.
            'Since unmanaged memory has no concept of structures, it only knows blocks
            'of memory, it must be given the total size of the block in order to translate
            'the unmanaged block into a structure. That is what we use the SizeOf
            'method for. The StructureToPtr method copies the contents of a structure to
            'a block of unmanaged memory. The "true" in the call to StructureToPtr tells
            'the api to release what the block held before. This is a standard method
            'that almost everyone uses. Once the structure is copied into unmanaged
            'memory, the next step is to copy the contents of the unmanaged memory to a
            'string variable using the Copy method of the marshal namespace. After the
            'copy is completed, the FreeHGlobal method is called to prevent a *major*
            'memory leak to occur. This provides a string variable that we can use to
            'interface to the JAM (or any api call) and satisfies the need to have a
            'method to return the data to the calling program.
            Try
               ' With no StructLayout or CharSet given, the structure is sequential and Ansi, so
               ' each Char marshals as one byte and the size is the sum of the SizeConst values: 4
               ' + 10×4 + 10×12 + 10×4 + 3×8 = 228.
               Dim size As Integer = Marshal.SizeOf(Me)
               Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
               Dim nstr As IntPtr = Marshal.AllocHGlobal(size)
               Try
                  Marshal.StructureToPtr(Me, nstr, True)
                  ' The whole buffer is copied before it is freed; after FreeHGlobal the pointer must
                  ' not be used.
                  Marshal.Copy(nstr, ByteArray, 0, size)
               Finally
                  Marshal.FreeHGlobal(nstr)
               End Try
               Return ByteArrayToString(ByteArray)
            Catch e As Exception
               ' The message box waits for the user before the exception is raised. The new
               ' exception carries the original message and stack trace as text only, not as
               ' InnerException, so the original exception type is lost to the caller.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function

         '+ This function translates the JAM string into the structure that
         '+ is defined to fit the data. The data is an exact fit including the delimiters
         '+ so that the display fields to do not have to be changed.
         Friend Function FromString(ByVal str As String) As QDBIStruct
            Try
               Dim tCount As Integer = Marshal.SizeOf(Me)
               ' A shorter str is padded with spaces to the record length in characters, because
               ' PtrToStructure reads that many bytes from this copy whatever the string's length.
               ' The copy is ANSI, one byte per character plus a terminating zero.
               Dim PSTemp As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(tCount)))
               ' The result is a new value; Me only supplies the type and size and is left
               ' unchanged.
               Dim rData As QDBIStruct = CType(Marshal.PtrToStructure(PSTemp, Me.GetType()), QDBIStruct)
               ' Freed only after PtrToStructure has copied the bytes into rData, which no longer
               ' refers to this buffer.
               Marshal.FreeHGlobal(PSTemp)
               Return rData
            Catch e As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function

         '+ This function translates a byte array to a string variable. Later versions
         '+ of .net will provide a unicode translation method that will also work
         '+ under XP. But for now, the following function (attributed to an article
         '+ in .net advisor) will convert to ansi strings, which is necessary to
         '+ interface to the current JAM structure.
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            ' unfortunately Visual Studio .NET 1.0 has no enCoder object to convert
            ' the Unicode string returned by SerializeToString into an ASCII string
            Try
               Dim l As Integer = Marshal.SizeOf(sQDBIInt)
               If byteArray Is Nothing Then
                  ' A missing array yields a blank record of full length rather than an empty
                  ' string.
                  Return New String(CChar(Space(1)), l)
               End If
               Dim sb As New StringBuilder
               Dim iLen As Byte
               For Each iLen In byteArray
                  ' Chr turns each byte into one character, so the string length equals the byte
                  ' count; bytes 0 to 127 map to the same code and 128 to 255 map through the
                  ' current ANSI code page.
                  sb.Append(Chr(iLen))
               Next
               Return sb.ToString
            Catch e As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function

         '+ This function translates a string into an array of bytes. The string is
         '+ returned as a unicode translation such that it can be passed to other
         '+ programs in any language.
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               Dim enc As New System.Text.UnicodeEncoding()
               ' UnicodeEncoding writes UTF-16 little-endian, two bytes per character with no byte
               ' order mark, so "AB" gives 4 bytes. This is not the inverse of ByteArrayToString,
               ' which reads one byte per character.
               Return enc.GetBytes(str)
            Catch e As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>M_STA_DEDUCTIONS.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End Function

      End Structure

      '">]" Enter Group data here
      '"TA Enter the name of the structure here
      '"
      '#W structure     M_STA_DEDUCTIONS
      '"
      '=Data Format Variables.  Edit as many as are needed to retrieve the
      '=  data from the rdata variable.
      '"
      '#V MsdSeqNo                                         ;String;QDBI;4;0;9;
      '#V MsdStaDedCode_1,MsdStaDedCode_2,MsdStaDedCode_3  ;String;QDBI;4;0;9;array
      '#V MsdStaDedCode_4,MsdStaDedCode_5,MsdStaDedCode_6  ;String;QDBI;4;0;9;array
      '#V MsdStaDedCode_7,MsdStaDedCode_8,MsdStaDedCode_9  ;String;QDBI;4;0;9;array
      '#V MsdStaDedCode_10                                 ;String;QDBI;4;0;9;array
      '#V MsdStaDedName_1,MsdStaDedName_2,MsdStaDedName_3  ;String;QDBI;12;0;12;array
      '#V MsdStaDedName_4,MsdStaDedName_5,MsdStaDedName_6  ;String;QDBI;12;0;12;array
      '#V MsdStaDedName_7,MsdStaDedName_8,MsdStaDedName_9  ;String;QDBI;12;0;12;array
      '#V MsdStaDedName_10                                 ;String;QDBI;12;0;12;array
      '#V MsdStaDedRefNo_1,MsdStaDedRefNo_2,MsdStaDedRefNo_3 
      '#V   ;String;QDBI;4;0;4;array
      '#V MsdStaDedRefNo_4,MsdStaDedRefNo_5,MsdStaDedRefNo_6 
      '#V   ;String;QDBI;4;0;4;array
      '#V MsdStaDedRefNo_7,MsdStaDedRefNo_8,MsdStaDedRefNo_9 
      '#V   ;String;QDBI;4;0;4;array
      '#V MsdStaDedRefNo_10                                ;String;QDBI;4;0;4;array
      '#V MsdAuditId                                       ;String;QDBI;8;0;8;
      '#V MsdAuditDate                                     ;String;QDBI;8;0;8;
      '#V MsdAuditTime                                     ;String;QDBI;8;0;8;
   End Structure
   Partial Public Structure M_STA_DED_PROFLE
      Implements IMasterfileRetriever

      Dim Tag As Object
      Dim ExtraData As Dictionary(Of String, Object)
      Dim IsDirty As Boolean
      Dim MspDiNo As String
      Dim MspProfile As String
      Dim MspSeqNo As String 'QDBI
      Dim MspName As String
      Dim MspProfileUse As String
      <ArraySize(9)> Dim MspStaDedCode() As String
      <ArraySize(9)> Dim MspOption() As String
      <ArraySize(9)> Dim MspCycle() As String
      <ArraySize(9)> Dim MspRate() As Double
      Dim MspAuditId As String 'QDBI
      Dim MspAuditDate As Date 'QDBI  MPE
      Dim MspAuditTime As Integer 'QDBI MPE

      ''' <summary>
      ''' These shared instances exist only to be measured by Marshal.SizeOf; their contents are
      ''' never read here.
      ''' </summary>
      Private Shared sHPInt As New HPStruct
      Private Shared sQDBIInt As New QDBIStruct

      ''' <summary>
      ''' A structure cannot declare a parameterless constructor, so this takes an argument whose
      ''' value is never read. Instances created without it keep Tag, ExtraData and all four arrays
      ''' as Nothing.
      ''' </summary>
      Public Sub New(ByVal dummy As String)
         Tag = New Object
         ExtraData = New Dictionary(Of String, Object)
         ' An upper bound of 9 gives ten elements, indices 0 to 9, matching the ten deduction
         ' slots of the record.
         ReDim MspStaDedCode(9)
         ReDim MspOption(9)
         ReDim MspCycle(9)
         ReDim MspRate(9)
      End Sub

#Region "Sizes for the structures"

      ''' <summary>
      ''' After trimming and upper-casing, only "QDBI" selects the QDBI size; any other value,
      ''' including Nothing, returns the HP structure size, and a failure there is reported under
      ''' the MPE name.
      ''' </summary>
      Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
         'this returns the amount of memory (in bytes) that is required to store
         'the structure for the associated method.
         'To find this information for structures to be returned, add up the lengths
         'provided in the comments
         If Trim(UCase(DataFormatString)) = "QDBI" Then
            Try
               Return Marshal.SizeOf(sQDBIInt)
            Catch e As Exception
               MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         Else
            Try
               Return Marshal.SizeOf(sHPInt)
            Catch e As Exception
               MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
               Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>M_STA_DED_PROFLE.  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
            End Try
         End If
      End Function
#End Region

   End Structure
End Class
