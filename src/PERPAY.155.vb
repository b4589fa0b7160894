Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices
Imports System.Text
Partial Public Class PERPAY
   Partial Structure D_PAY_CONT_EVENT : Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
      ''' <summary>
      ''' This is the interface entry point. The text comes from the AsString overload that takes
      ''' the format string.
      ''' </summary>
      Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
         Return AsString(DataFormatString)
      End Function
      ''' <summary>
      ''' This is the interface entry point for reading. The parsing is done by the FromString
      ''' overload that takes the format string, and its result is cast to the interface.
      ''' </summary>
      Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
         Return CType(FromString(str, DataFormatString), LorroZo.TELTANORNetBase.IMasterfileRetriever)
      End Function
      ''' <summary>
      ''' Fields are marshaled in declaration order with no separators, each taking SizeConst
      ''' characters. Reordering, inserting or resizing a field shifts the column of every later
      ''' field in the text record. With one byte per char the record totals 274 characters.
      ''' </summary>
      Private Structure HPStruct
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDiSsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn0() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend ESsn() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDist1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend ESsn1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EYear() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EDist2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESsn20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=9)> Friend DSsn2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EYear2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EContractNoRev() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditId() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditDate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EAuditTime() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend ESeqNo() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPosition() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend ERate() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EUnits() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ERateType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EUnitType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EPayType() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EStaDedProfile() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPaySchedule() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EPayrollBegN() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EPayrollEndN() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend ERetBase() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=8)> Friend ERetCodes() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EWorkSched() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateBegin() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateEnd() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EContractPay() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EFtdPaid() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=6)> Friend EPctDetail() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=4)> Friend EDateUploaded() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=2)> Friend EUploadSeq() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EStatus() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EAccts() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend ESui() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EBen() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EFicaGroup() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=15)> Friend EMf() As Char
         ''' <summary>
         ''' These are fifty-two one-character payment flags. With one byte per char, EPayment_1
         ''' sits at zero-based column 172 and EPayment_52 at column 223, and ERfu follows at
         ''' columns 224 to 273.
         ''' </summary>
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_1() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_2() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_3() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_4() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_5() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_6() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_7() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_8() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_9() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_10() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_11() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_12() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_13() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_14() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_15() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_16() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_17() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_18() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_19() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_20() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_21() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_22() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_23() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_24() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_25() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_26() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_27() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_28() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_29() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_30() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_31() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_32() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_33() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_34() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_35() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_36() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_37() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_38() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_39() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_40() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_41() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_42() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_43() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_44() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_45() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_46() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_47() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_48() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_49() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_50() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_51() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=1)> Friend EPayment_52() As Char
         <MarshalAs(UnmanagedType.ByValArray, SIZECONST:=50)> Friend ERfu() As Char
         Friend Function AsString() As String
            Try
               ' Marshal.SizeOf gives the marshaled width of the whole structure, which sets both
               ' the buffer and the output length.
               Dim iLen As Integer = Marshal.SizeOf(Me)
               ' VB array bounds are upper indices, so this array holds exactly iLen bytes.
               Dim barr(Marshal.SizeOf(Me) - 1) As Byte
               Dim pLocal As IntPtr = Marshal.AllocHGlobal(iLen)
               Marshal.StructureToPtr(Me, pLocal, True)
               ' The bytes must be copied out before FreeHGlobal releases the buffer. Swapping
               ' these two steps would read freed memory.
               Marshal.Copy(pLocal, barr, 0, iLen)
               Marshal.FreeHGlobal(pLocal)
               AsString = ByteArrayToString(barr)
            Catch ex As Exception
               ' The user sees a modal box first. The caller then gets an ApplicationException
               ' whose text carries the original message and stack trace.
               MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         ''' <summary>
         ''' Returns a new HPStruct parsed from str. Me supplies only the type and is left
         ''' unchanged.
         ''' </summary>
         Friend Function FromString(ByVal str As String) As HPStruct
            Try
               Dim iLen As Integer = Marshal.SizeOf(Me)
               ' PtrToStructure below reads the full structure size from this buffer, so str must
               ' hold at least one whole record. StringToHGlobalAnsi converts through the system
               ' ANSI code page and appends a trailing null.
               Dim pLocal As IntPtr = Marshal.StringToHGlobalAnsi(str)
               FromString = CType(Marshal.PtrToStructure(pLocal, Me.GetType), HPStruct)
               Marshal.FreeHGlobal(pLocal)
            Catch ex As Exception
               MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
            Try
               Dim SLen As Integer = Marshal.SizeOf(sHPInt)
               ' A missing array yields a blank record of spaces as wide as sHPInt marshals to. An
               ' empty array instead yields an empty string.
               If byteArray Is Nothing Then
                  ByteArrayToString = New String(CType(Space(1), Char), SLen)
                  Exit Function
               End If
               ByteArrayToString = ""
               ' Each byte becomes one character, so the string length equals the byte count. Chr
               ' maps bytes above 127 through the current ANSI code page.
               For Each b As Byte In byteArray
                  ByteArrayToString &= Chr(b).ToString
               Next b
            Catch ex As Exception
               MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
         Private Shared Function StringToByteArray(ByVal str As String) As Byte()
            Try
               ' UnicodeEncoding writes UTF-16 little-endian without a byte-order mark, two bytes
               ' per character, so a 274-character record gives 548 bytes.
               StringToByteArray = (New UnicodeEncoding).GetBytes(str)
            Catch ex As Exception
               MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
               Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
         End Function
      End Structure
   End Structure
End Class
