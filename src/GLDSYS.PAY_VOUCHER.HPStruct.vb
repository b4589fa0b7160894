Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS
    Partial Public Structure PAY_VOUCHER
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "Structures"

        ''' <summary>
        ''' Fixed-width voucher record whose field order and widths are the file layout. The widths
        ''' total 614 characters, and each Char marshals as one ANSI byte, so the record is 614
        ''' bytes. Moving, resizing or inserting a field shifts every later offset.
        ''' </summary>
        Private Structure HPStruct
            ''*****************************************************************
            ''*                      Structure Definition                     *
            ''*                      ====================                     *
            ''*---------------------------------------------------------------*
            ''*     Program : GLDSYS                       File No : 2213     *
            ''*     Date    : 05/21/24                     Sequence: 5        *
            ''*****************************************************************
            ''*                      Note:                                    *
            ''*                      To byte-align structure in VB.Net,       *
            ''*                      imports System.Runtine.InteropServices   *
            ''*                      then add the following immediately       *
            ''*                      before the Stucture definition.          *
            ''*                      <StructLayout(LayoutKind.Sequential,     *
            ''*                      Pack:=1)> _                              *
            ''*****************************************************************
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDist() As Char '' Department/Branch Code   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefYear() As Char '' year in 2 digit  
            ''' <summary>
            ''' Primary key, placed after RefDist and RefYear so it occupies characters 5 to 10 of
            ''' the record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char '' cv no  ******* PK ******
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char '' division number  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char '' cv year 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateEnt() As Char '' réception 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DatePaid() As Char '' Paye 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WrNo() As Char '' Wr   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend InvDate() As Char '' Invoice Date   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend InvNo() As Char '' Invoice Number  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend VeNo() As Char '' Vendor Number  
            ''' <summary>
            ''' Each account line is a 40-character account followed by an 8-character amount. The
            ''' four lines take 48 characters each, 192 in all, and end at character 262.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass1() As Char '' Account  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount1() As Char '' Amount 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass2() As Char '' Account 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount2() As Char '' Amount  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass3() As Char '' Account 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount3() As Char '' Amount  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass4() As Char '' Account  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount4() As Char '' Amount  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Batch() As Char '' Batch   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Flag() As Char '' Flag not used   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Hold() As Char '' Hold  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend TransSeq() As Char '' Transation Sequence   
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend UFlag_1() As Char '' user flag  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend UFlag_2() As Char '' USER flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend UFlag_3() As Char '' user flag    
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend UFlag_4() As Char '' user flag  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate_1() As Char '' user transation rate  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate_2() As Char '' user transation rate  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate_3() As Char '' user transation rate  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate_4() As Char '' user transation rate  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount_1() As Char '' USER amount #1  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount_2() As Char '' USER amount #2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount_3() As Char '' USER amount #3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount_4() As Char '' USER amount #4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb41() As Char '' object number #41 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb21() As Char '' object number #21 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb42() As Char '' object number #42 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb22() As Char '' object number #22 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb43() As Char '' object number #43 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb23() As Char '' object number #23 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb44() As Char '' object number #44 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb24() As Char '' object number #24 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Pv1099_1() As Char '' 1099 vendor flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Pv1099_2() As Char '' 1099 vendor flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Pv1099_3() As Char '' 1099 vendor flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Pv1099_4() As Char '' 1099 vendor flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiscountPct() As Char '' Discount percent 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans_1() As Char '' Override Transation rate 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans_2() As Char '' Override Transation rate 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans_3() As Char '' Override Transation rate 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans_4() As Char '' Override Transation rate 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted_1() As Char '' vendor posted flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted_2() As Char '' vendor posted flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted_3() As Char '' vendor posted flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted_4() As Char '' vendor posted flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag_1() As Char '' Discount Flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag_2() As Char '' Discount Flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag_3() As Char '' Discount Flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag_4() As Char '' Discount Flag 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend AcctDesc_1() As Char '' Account description 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend AcctDesc_2() As Char '' Account description 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend AcctDesc_3() As Char '' Account description 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend AcctDesc_4() As Char '' Account description 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ViDi() As Char '' vendor invoice division  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend ViVe() As Char '' vendor invoice  vendor  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend ViInv() As Char '' vendor invoice number 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend VeAddrNo() As Char '' vendor address number  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend LocalUse() As Char '' Local Use  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend SeparateCheckFlag() As Char '' Separate Check Flag  
            ''' <summary>
            ''' Eight characters wide, unlike the four-character DateEnt, DatePaid, InvDate and
            ''' AuditDate fields, so date handling cannot share one width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PaymentDueDate() As Char '' Payment Due Date  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend XDdStatus() As Char '' Direct Deposit Status 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend XDdAuditId() As Char '' Direct Deposit Audit Id. 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend XDdAuditDate() As Char '' Direct Deposit Audir DAte 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend XDdAuditTime() As Char '' Direct Deposit Audit time 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend DescRfu() As Char '' Description  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char '' audit date  
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char '' audit ID 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char '' audit time 


            ''' <summary>
            ''' Renders the structure as the flat record text, one character per marshaled byte, so
            ''' a full record comes back as 614 characters.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim StructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim ByteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte

                    Dim mPtr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(StructSize)
                    Try
                        ' Copies the fields into unmanaged memory as one-byte ANSI characters in
                        ' declared order. That byte image is what becomes the record text.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, mPtr, True)
                        System.Runtime.InteropServices.Marshal.Copy(mPtr, ByteArray, 0, StructSize)
                    Finally
                        ' Freed after the bytes are copied out, since ByteArray is the only copy that
                        ' survives. The Finally also frees it when marshalling throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(mPtr)
                    End Try

                    Return ByteArrayToString(ByteArray)

                Catch ex As Exception
                    ' The message box shows before the rethrow, so the caller sees the exception
                    ' only after the user dismisses it. The ApplicationException carries the
                    ' original message and stack trace as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function
            ''' <summary>
            ''' Returns a new HPStruct read from the text and leaves this instance unchanged, so
            ''' callers must use the result. A shorter text is first padded with spaces to a whole
            ''' record of 614 characters, because one full record width is read from its ANSI copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim StructSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)

                    ' This writes one byte per character in the system ANSI code page plus a
                    ' trailing zero, matching the one-byte char fields. The buffer has to be freed
                    ' once the structure has been read from it.
                    Dim mPtr As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(StructSize)))
                    Dim tStruct As HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(mPtr, Me.GetType()), HPStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(mPtr)

                    Return tStruct

                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function
            ''' <summary>
            ''' Each byte becomes exactly one character through Chr, so the string length equals the
            ''' byte count. Offsets in the text therefore match offsets in the record.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    ''get record len
                    Dim RecordLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    ' A missing array yields a blank record of full record length instead of an
                    ' empty string, so every field position still exists in the result.
                    If byteArray Is Nothing Then
                        Return New String(Space(1), RecordLen)
                    End If

                    Dim str As String = ""
                    For Each s As Byte In byteArray
                        str &= (Chr(s)).ToString
                    Next

                    Return str

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function
            ''' <summary>
            ''' Encodes as UTF-16 with two bytes per character and no byte order mark, so a
            ''' 614-character record becomes 1,228 bytes. This is not the one-byte layout that
            ''' AsString and FromString use.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)

                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PAY_VOUCHER.  message>" & ex.Message.ToString() & "<stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function

        End Structure

#End Region 'Structures

    End Structure

End Class 'GLDSYS
