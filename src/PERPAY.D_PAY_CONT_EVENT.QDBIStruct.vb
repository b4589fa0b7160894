' Converts one fixed-width text record of the contract pay event file to and from a marshaled
' structure of character arrays. QDBIStruct lays out every field of the record in column order as
' a fixed-length char array. AsString marshals an instance to unmanaged memory, copies the bytes
' out, and turns each byte into one character through ByteArrayToString. FromString goes the other
' way by marshaling an ANSI copy of a string back into a new instance. Any failure shows a message
' box and is then rethrown as an ApplicationException carrying the original message and stack
' trace.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY


 Partial Public Structure D_PAY_CONT_EVENT
   Implements IMasterfileRetriever

   '***** Ascii Layout *****
'        NAME                      TYPE       SIZE      COLS    
'        H_DI_SSN                  C            3       1 -    3
'        H_SSN                     C            9       4 -   12
'        H_YEAR                    C            4      13 -   16
'        H_CONTRACT_TYPE           C            2      17 -   18
'        H_CONTRACT_NO             C            2      19 -   20
'        H_CONTRACT_NO_REV         C            2      21 -   22
'  Between here is the primary master file body
'        H_AUDIT_ID                C            8      23 -   30
'        H_AUDIT_DATE              C            8      31 -   38
'        H_AUDIT_TIME              C            8      39 -   46
'        H_SEQ_NO                  C            4      47 -   50
'        H_TYPE                    C            4      51 -   54
'        H_POSITION                C            6      55 -   60
'        H_RATE                    C            8      61 -   68
'        H_UNITS                   C            8      69 -   76
'        H_RATE_TYPE               C            1      77 -   77
'        H_UNIT_TYPE               C            1      78 -   78
'        H_PAY_TYPE                C            4      79 -   82
'        H_STA_DED_PROFILE         C            6      83 -   88
'        H_PAY_SCHEDULE            C            6      89 -   94
'        H_PAYROLL_BEG_N           C            2      95 -   96
'        H_PAYROLL_END_N           C            2      97 -   98
'        H_RET_BASE                C           12      99 -  110
'        H_RET_CODES               C            8     111 -  118
'        H_WORK_SCHED              C            4     119 -  122
'        H_DATE_BEGIN              C            8     123 -  130
'        H_DATE_END                C            8     131 -  138
'        H_CONTRACT_PAY            C           12     139 -  150
'        H_FTD_PAID                C           12     151 -  162
'        H_PCT_DETAIL              C           12     163 -  174
'        H_DATE_UPLOADED           C            8     175 -  182
'        H_UPLOAD_SEQ              C            2     183 -  184
'        H_STATUS                  C            1     185 -  185
'        H_ACCTS                   C            1     186 -  186
'        H_SUI                     C            1     187 -  187
'        H_BEN                     C            1     188 -  188
'        H_FICA_GROUP              C            1     189 -  189
'        H_MF                      C           15     190 -  204  - this augments the key
'        H_PAYMENT_1               C            1     205 -  205
'        H_PAYMENT_2               C            1     206 -  206
'        H_PAYMENT_3               C            1     207 -  207
'        H_PAYMENT_4               C            1     208 -  208
'        H_PAYMENT_5               C            1     209 -  209
'        H_PAYMENT_6               C            1     210 -  210
'        H_PAYMENT_7               C            1     211 -  211
'        H_PAYMENT_8               C            1     212 -  212
'        H_PAYMENT_9               C            1     213 -  213
'        H_PAYMENT_10              C            1     214 -  214
'        H_PAYMENT_11              C            1     215 -  215
'        H_PAYMENT_12              C            1     216 -  216
'        H_PAYMENT_13              C            1     217 -  217
'        H_PAYMENT_14              C            1     218 -  218
'        H_PAYMENT_15              C            1     219 -  219
'        H_PAYMENT_16              C            1     220 -  220
'        H_PAYMENT_17              C            1     221 -  221
'        H_PAYMENT_18              C            1     222 -  222
'        H_PAYMENT_19              C            1     223 -  223
'        H_PAYMENT_20              C            1     224 -  224
'        H_PAYMENT_21              C            1     225 -  225
'        H_PAYMENT_22              C            1     226 -  226
'        H_PAYMENT_23              C            1     227 -  227
'        H_PAYMENT_24              C            1     228 -  228
'        H_PAYMENT_25              C            1     229 -  229
'        H_PAYMENT_26              C            1     230 -  230
'        H_PAYMENT_27              C            1     231 -  231
'        H_PAYMENT_28              C            1     232 -  232
'        H_PAYMENT_29              C            1     233 -  233
'        H_PAYMENT_30              C            1     234 -  234
'        H_PAYMENT_31              C            1     235 -  235
'        H_PAYMENT_32              C            1     236 -  236
'        H_PAYMENT_33              C            1     237 -  237
'        H_PAYMENT_34              C            1     238 -  238
'        H_PAYMENT_35              C            1     239 -  239
'        H_PAYMENT_36              C            1     240 -  240
'        H_PAYMENT_37              C            1     241 -  241
'        H_PAYMENT_38              C            1     242 -  242
'        H_PAYMENT_39              C            1     243 -  243
'        H_PAYMENT_40              C            1     244 -  244
'        H_PAYMENT_41              C            1     245 -  245
'        H_PAYMENT_42              C            1     246 -  246
'        H_PAYMENT_43              C            1     247 -  247
'        H_PAYMENT_44              C            1     248 -  248
'        H_PAYMENT_45              C            1     249 -  249
'        H_PAYMENT_46              C            1     250 -  250
'        H_PAYMENT_47              C            1     251 -  251
'        H_PAYMENT_48              C            1     252 -  252
'        H_PAYMENT_49              C            1     253 -  253
'        H_PAYMENT_50              C            1     254 -  254
'        H_PAYMENT_51              C            1     255 -  255
'        H_PAYMENT_52              C            1     256 -  256
'        H_WR_NO                   C            8     257 -  264

   '***** Internal Structures and Objects *****
   ''' <summary>
   ''' This is the structure used to read and write the data to disk
   ''' </summary>
   Private Structure QDBIStruct

      ''' <summary>
      ''' Field order and SizeConst values are the only link between this structure and the record
      ''' columns, because marshaling places fields one after another with no offsets given. Moving,
      ''' resizing or inserting a field shifts every later column in each record read or written.
      ''' EDiSsn through EContractNoRev cover columns 1 to 22, the part the layout places before the
      ''' master file body. The widths of all fields add up to 264, the last column in the layout
      ''' above.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend EDiSsn() As Char    '3
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend ESsn() As Char    '9

      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EYear() As Char   '4 
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EContractType() As Char  '2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EContractNo() As Char  '2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EContractNoRev() As Char  '2
      ''' <summary>
      ''' The master file body starts here at column 23, right after the 22 characters of key
      ''' fields.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EAuditId() As Char '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EAuditDate() As Char '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EAuditTime() As Char  '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend ESeqNo() As Char '4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EType() As Char   '4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EPosition() As Char  '6
      ''' <summary>
      ''' Rates, units and money amounts are kept as plain characters like every other field.
      ''' Nothing in this structure parses them, so their numeric format is whatever the record text
      ''' holds.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ERate() As Char  '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EUnits() As Char  '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ERateType() As Char  '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EUnitType() As Char  '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EPayType() As Char   '4
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EStaDedProfile() As Char    '6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend EPaySchedule() As Char  '6
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EPayrollBegN() As Char  '2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EPayrollEndN() As Char   '2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend ERetBase() As Char   '12
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend ERetCodes() As Char   '8 
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend EWorkSched() As Char   '4
      ''' <summary>
      ''' Dates are held as 8 raw characters, and no date conversion happens at this level.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EDateBegin() As Char   '8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EDateEnd() As Char '8 
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EContractPay() As Char    '12
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EFtdPaid() As Char   '12
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend EPctDetail() As Char  ' 12
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EDateUploaded() As Char ' 8
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend EUploadSeq() As Char  '2
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EStatus() As Char  '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EAccts() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend ESui() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EBen() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EFicaGroup() As Char  '1
      ''' <summary>
      ''' EMf takes columns 190 to 204, and the layout notes that it extends the key even though it
      ''' sits inside the body.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=15)> Friend EMf() As Char  '15
      ''' <summary>
      ''' EPayment_1 through EPayment_52 are 52 separate one-character fields in columns 205 to 256.
      ''' They are declared one by one, so a loop over them has to name each field.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_1() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_2() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_3() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_4() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_5() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_6() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_7() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_8() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_9() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_10() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_11() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_12() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_13() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_14() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_15() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_16() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_17() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_18() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_19() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_20() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_21() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_22() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_23() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_24() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_25() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_26() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_27() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_28() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_29() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_30() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_31() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_32() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_33() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_34() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_35() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_36() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_37() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_38() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_39() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_40() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_41() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_42() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_43() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_44() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_45() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_46() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_47() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_48() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_49() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_50() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_51() As Char '1
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend EPayment_52() As Char '1
      ''' <summary>
      ''' EWrNo fills columns 257 to 264 and closes the record, so its end marks the total record
      ''' length.
      ''' </summary>
      <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend EWrNo() As Char

      ''' <summary>
      ''' Produces the record text by marshaling this instance into a temporary unmanaged block. The
      ''' bytes are copied into a managed buffer and then mapped one byte to one character, so the
      ''' result is as long as the marshaled size.
      ''' </summary>
      Friend Function AsString() As String
         Try
            ' Both the buffer and the unmanaged block are sized by the marshaled layout, not by
            ' the managed instance. The copy at the next steps therefore takes exactly one record.
            Dim QDBISize As Integer = Marshal.SizeOf(Me)
            Dim MyBuffer(Marshal.SizeOf(Me) - 1) As Byte
            Dim iptr As IntPtr = Marshal.AllocHGlobal(QDBISize)
            Try
               ' StructureToPtr writes each char array in declaration order at its fixed width.
               ' This is what turns the separate fields into one contiguous record.
               Marshal.StructureToPtr(Me, iptr, True)
               Marshal.Copy(iptr, MyBuffer, 0, QDBISize)
            Finally
               ' Freeing inside Finally releases the unmanaged block even when StructureToPtr or
               ' Copy throws.
               Marshal.FreeHGlobal(iptr)
            End Try
            ' The byte-to-character step happens after the block is freed, because it works only
            ' on the managed copy in MyBuffer.
            AsString = ByteArrayToString(MyBuffer)
         Catch ex As Exception
            ' MsgBox opens a modal dialog before the rethrow, so a caller only receives the
            ' ApplicationException after someone closes the box. The same pattern is used in every
            ' method here.
            MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' Reads a record from text. The string is copied to unmanaged memory as ANSI, one byte per
      ''' character plus a terminating null. PtrToStructure then reads SizeOf bytes from that block,
      ''' so a shorter str is first padded with spaces to the record length.
      ''' </summary>
      Friend Function FromString(ByVal str As String) As QDBIStruct
         Try
            ' The marshaled size sets both the padding length and the number of bytes
            ' PtrToStructure reads back.
            Dim QDBISize As Integer = Marshal.SizeOf(Me)
            ' A Nothing str is passed through unchanged, and StringToHGlobalAnsi returns a zero
            ' pointer for it. PadRight never truncates, so a longer string is copied whole. For
            ' example, with a 300-character input only the first SizeOf bytes are read into the
            ' fields, and the rest is ignored.
            Dim ptrQDBI As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(QDBISize)))
            ' With a zero pointer PtrToStructure returns Nothing instead of a structure. Otherwise
            ' it fills every char array from consecutive bytes of the block.
            Dim obj As Object = Marshal.PtrToStructure(ptrQDBI, Me.GetType)
            ' A Nothing result, which comes from a Nothing input, is replaced by a default
            ' QDBIStruct. In that structure the char arrays are Nothing rather than blank-filled.
            Dim mdsr As QDBIStruct = If(obj Is Nothing, New QDBIStruct, CType(obj, QDBIStruct))
            ' The block is freed only once the structure has been read, since PtrToStructure
            ' copies out of it.
            Marshal.FreeHGlobal(ptrQDBI)
            ' The result is a new structure, and Me is left unchanged, so callers must use the
            ' returned value.
            fromstring = mdsr
         Catch ex As Exception
            MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' Turns marshaled bytes into text with one character per byte, in the order the bytes
      ''' appear. AsString uses it to produce the record string.
      ''' </summary>
      Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
         Try
            ' This size is used only for the Nothing case below, where it sets how long the blank
            ' record is.
            Dim QDBISize = Marshal.SizeOf(sQDBIInt)
            If byteArray Is Nothing Then
               ' With Option Strict Off, Space(1) is converted implicitly to the space Char. A
               ' Nothing array therefore yields a string of QDBISize spaces rather than an
               ' exception.
               ByteArrayToString = New String(Space(1), QDBISize)
               Exit Function
            End If
            Dim QDBIFromBA As String
            QDBIFromBA = ""
            ' Chr maps each byte value to one Char, so the output length always equals the byte
            ' count; a 264-byte buffer gives a 264-character string. Values above 127 are mapped
            ' through the current ANSI code page.
            For Each b As Byte In byteArray
               QDBIFromBA &= Chr(b).ToString
            Next
            ByteArrayToString = QDBIFromBA
         Catch ex As Exception
            MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function

      ''' <summary>
      ''' Encodes with UnicodeEncoding, which gives UTF-16 little-endian at two bytes per character
      ''' and no byte order mark. A 264-character record string becomes 528 bytes, unlike the one
      ''' byte per character that AsString and FromString use.
      ''' </summary>
      Private Shared Function StringToByteArray(ByVal str As String) As Byte()
         Dim encoding As UnicodeEncoding = New UnicodeEncoding()
         Try
            ' A Nothing str makes GetBytes throw, and that case ends in the message box and
            ' ApplicationException below.
            Return encoding.GetBytes(str)
         Catch ex As Exception
            MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_CONT_EVENT.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
         End Try
      End Function


   End Structure

  End Structure

 End Class
