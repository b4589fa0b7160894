' Converts a fixed-width credit memo record string into a CREDIT_MEMO value and back, for two
' record layouts. FromString picks the layout from the format name. It marshals the string into
' the matching nested structure: QDBIStruct for "QDBI", HPStruct for anything else. That structure
' is held in sQDBIInt or sHPInt. Each raw character field is then turned into a typed CREDIT_MEMO
' member through QSSHPNET helpers. In the nested structures, MarshalAs gives each field a fixed
' run of characters, so their SizeConst values add up to the record length, and AsString marshals
' the fields back into one string; the IMasterfileRetriever members route generic callers into
' these methods.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS

    Partial Public Structure CREDIT_MEMO
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds a new CREDIT_MEMO from a record string rather than filling in Me, so the caller
        ''' must use the returned value. The format name is upper-cased and trimmed before matching,
        ''' so " qdbi " selects the QDBI layout just as "QDBI" does.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CREDIT_MEMO
            Try
                ' Starts from a default value, so any member that a branch does not assign keeps
                ' its default in the result.
                Dim crMemo As New CREDIT_MEMO
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Parses into the sQDBIInt field rather than into a local. Each call
                        ' therefore overwrites whatever the previous call left there, and calls
                        ' made at the same time would share that one value.
                        sQDBIInt = sQDBIInt.FromString(str)
                        crMemo.RefDist = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        crMemo.RefYear = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        crMemo.No = QSSHPNET.HPStrToVBStr(sQDBIInt.No)
                        ' DiNo and YrNo repeat the RefDist and RefYear conversions, because
                        ' QDBIStruct has only those two fields for the district and year, while
                        ' HPStruct stores them separately.
                        crMemo.DiNo = QSSHPNET.DeflateString(sQDBIInt.RefDist, 2, "0", True)
                        crMemo.YrNo = QSSHPNET.QDBIYearToVBStr(sQDBIInt.RefYear, "XX")
                        ' Dates in this layout are read with HPUnsignedNumToVBDate, whereas the HP
                        ' branch reads the same members with COMPToVBDate, so the same date
                        ' arrives in a different raw form in each layout.
                        crMemo.DateEnt = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateEnt)
                        crMemo.DatePaid = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DatePaid)
                        crMemo.WrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.WrNo)
                        crMemo.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.DateStamp)
                        crMemo.Desc = QSSHPNET.HPStrToVBStr(sQDBIInt.Desc)
                        crMemo.VeNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeNo)
                        crMemo.Acctclass = QSSHPNET.HPStrToVBStr(sQDBIInt.Acctclass)
                        ' The numeric members pass a second argument to their converter: 2 for
                        ' Amount, UAmount and DiscountPct, 4 for UTrate, and 0 for Batch and
                        ' AuditTime.
                        crMemo.Amount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.Amount, 2)
                        crMemo.Batch = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.Batch, 0)
                        crMemo.Flag = QSSHPNET.HPStrToVBStr(sQDBIInt.Flag)
                        crMemo.Hold = QSSHPNET.HPStrToVBStr(sQDBIInt.Hold)
                        crMemo.UTrate = QSSHPNET.QDBISignedNumToVar(sQDBIInt.UTrate, 4)
                        crMemo.UAmount = QSSHPNET.QDBISignedNumToVar(sQDBIInt.UAmount, 2)
                        crMemo.UOb4 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb4)
                        crMemo.UOb2 = QSSHPNET.HPStrToVBStr(sQDBIInt.UOb2)
                        crMemo.Cm1099 = QSSHPNET.HPStrToVBStr(sQDBIInt.Cm1099)
                        crMemo.DiscountPct = QSSHPNET.QDBISignedNumToVar(sQDBIInt.DiscountPct, 2)
                        crMemo.OverrideTrans = QSSHPNET.HPStrToVBStr(sQDBIInt.OverrideTrans)
                        crMemo.Velposted = QSSHPNET.HPStrToVBStr(sQDBIInt.Velposted)
                        crMemo.DiscountFlag = QSSHPNET.HPStrToVBStr(sQDBIInt.DiscountFlag)
                        crMemo.Filler = QSSHPNET.HPStrToVBStr(sQDBIInt.Filler)
                        crMemo.AuditDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        crMemo.AuditId = QSSHPNET.HPStrToVBStr(sQDBIInt.AuditId)
                        crMemo.AuditTime = QSSHPNET.HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                        ' VeAddrNo sits right after VeNo in the QDBI record but after AuditTime in
                        ' the HP record; members are copied by name, so the order of fields in the
                        ' record does not affect this mapping.
                        crMemo.VeAddrNo = QSSHPNET.HPStrToVBStr(sQDBIInt.VeAddrNo)
                        ' Rfu is also left at its default in this branch, like the XDD members.
                        crMemo.PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(sQDBIInt.PaymentDueDate)
                        '
                        '   NOTE: QDBI does NOT include the XDD fields
                        '
                    Case Else
                        ' Any format name other than QDBI, including an unrecognised one, falls
                        ' through to the HP layout. As in the QDBI branch, the parse overwrites a
                        ' field, here sHPInt, on every call.
                        sHPInt = sHPInt.FromString(str)
                        crMemo.RefDist = QSSHPNET.HPStrToVBStr(sHPInt.RefDist)
                        crMemo.RefYear = QSSHPNET.HPStrToVBStr(sHPInt.RefYear)
                        crMemo.No = QSSHPNET.HPStrToVBStr(sHPInt.No)
                        crMemo.DiNo = QSSHPNET.HPStrToVBStr(sHPInt.DiNo)
                        crMemo.YrNo = QSSHPNET.HPStrToVBStr(sHPInt.YrNo)
                        ' Most HP dates go through COMPToVBDate, but PaymentDueDate and
                        ' XDdAuditDate further down are read with HPUnsignedNumToVBDate instead,
                        ' so a change to one date converter does not reach those two.
                        crMemo.DateEnt = QSSHPNET.COMPToVBDate(sHPInt.DateEnt)
                        crMemo.DatePaid = QSSHPNET.COMPToVBDate(sHPInt.DatePaid)
                        crMemo.WrNo = QSSHPNET.HPStrToVBStr(sHPInt.WrNo)
                        crMemo.DateStamp = QSSHPNET.COMPToVBDate(sHPInt.DateStamp)
                        crMemo.Desc = QSSHPNET.HPStrToVBStr(sHPInt.Desc)
                        crMemo.VeNo = QSSHPNET.HPStrToVBStr(sHPInt.VeNo)
                        crMemo.Acctclass = QSSHPNET.HPStrToVBStr(sHPInt.Acctclass)
                        ' Amount and UAmount come from 8-character fields through COMP3ToVar,
                        ' while the other numbers in this layout go through COMPToVar.
                        crMemo.Amount = QSSHPNET.COMP3ToVar(sHPInt.Amount, 13, 2)
                        crMemo.Batch = QSSHPNET.COMPToVar(sHPInt.Batch, 0)
                        crMemo.Flag = QSSHPNET.HPStrToVBStr(sHPInt.Flag)
                        crMemo.Hold = QSSHPNET.HPStrToVBStr(sHPInt.Hold)
                        ' UTrate is read here with 3 as the second argument against 4 in the QDBI
                        ' branch, so the same member is converted with different values depending
                        ' on the layout.
                        crMemo.UTrate = QSSHPNET.COMPToVar(sHPInt.UTrate, 3)
                        crMemo.UAmount = QSSHPNET.COMP3ToVar(sHPInt.UAmount, 13, 2)
                        crMemo.UOb4 = QSSHPNET.HPStrToVBStr(sHPInt.UOb4)
                        crMemo.UOb2 = QSSHPNET.HPStrToVBStr(sHPInt.UOb2)
                        crMemo.Cm1099 = QSSHPNET.HPStrToVBStr(sHPInt.Cm1099)
                        crMemo.DiscountPct = QSSHPNET.COMPToVar(sHPInt.DiscountPct, 2)
                        crMemo.OverrideTrans = QSSHPNET.HPStrToVBStr(sHPInt.OverrideTrans)
                        crMemo.Velposted = QSSHPNET.HPStrToVBStr(sHPInt.Velposted)
                        crMemo.DiscountFlag = QSSHPNET.HPStrToVBStr(sHPInt.DiscountFlag)
                        crMemo.Filler = QSSHPNET.HPStrToVBStr(sHPInt.Filler)
                        crMemo.AuditDate = QSSHPNET.COMPToVBDate(sHPInt.AuditDate)
                        crMemo.AuditId = QSSHPNET.HPStrToVBStr(sHPInt.AuditId)
                        crMemo.AuditTime = QSSHPNET.COMPToVar(sHPInt.AuditTime, 0)
                        crMemo.VeAddrNo = QSSHPNET.HPStrToVBStr(sHPInt.VeAddrNo)
                        crMemo.PaymentDueDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.PaymentDueDate)
                        ' The XDd fields and Rfu exist only in the HP layout, so this is the one
                        ' branch that fills them.
                        crMemo.XDdStatus = QSSHPNET.HPStrToVBStr(sHPInt.XDdStatus)
                        crMemo.XDdAuditId = QSSHPNET.HPStrToVBStr(sHPInt.XDdAuditId)
                        crMemo.XDdAuditDate = QSSHPNET.HPUnsignedNumToVBDate(sHPInt.XDdAuditDate)
                        crMemo.XDdAuditTime = QSSHPNET.HPUnsignedNumToVar(sHPInt.XDdAuditTime, 0)
                        crMemo.Rfu = QSSHPNET.HPStrToVBStr(sHPInt.Rfu)
                End Select
                ' CREDIT_MEMO is a structure, so the caller receives its own copy of the parsed
                ' value.
                Return crMemo
            Catch ex As Exception
                ' Shows the error text in a message box and then throws an ApplicationException
                ' carrying the same text. The original exception is not attached as
                ' InnerException, so its type and trace survive only inside the message string.
                MsgBox("Error in Public FromString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Ignores obj and serializes Me instead, so callers must invoke it on the instance they
        ''' want written.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return Me.AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Returns the parsed record boxed as IMasterfileRetriever. Me's members are not replaced
        ''' by the parse, so callers must keep the returned object.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return Me.FromString(str, DataFormatString)
        End Function


        ' ---------------------------------------------------------------------------
        '   History header holding structure
        ' ---------------------------------------------------------------------------
        Private Structure HPStruct
            ''' <summary>
            ''' Each Char array marshals as exactly SizeConst characters, one byte each under the
            ''' default ANSI layout, in declaration order. The HP record is therefore 198 bytes, and
            ''' resizing or reordering any field shifts every field after it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefDist() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RefYear() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char              'STRING 12 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateEnt() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DatePaid() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WrNo() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend DateStamp() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Desc() As Char              'STRING 30 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend VeNo() As Char              'STRING 6 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=40)> Friend Acctclass() As Char              'STRING 40 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend Amount() As Char              'MONEY 3.2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Batch() As Char              'INTEGER 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Flag() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Hold() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend UTrate() As Char              'COMPBIGDEC2 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UAmount() As Char              'MONEY 3.2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb4() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb2() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Cm1099() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiscountPct() As Char              'COMPBIGDEC2 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Filler() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char              'STRING 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char              'INTEGER 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend VeAddrNo() As Char              'STRING 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PaymentDueDate() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend XDdStatus() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend XDdAuditId() As Char              'STRING 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend XDdAuditDate() As Char              'DATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend XDdAuditTime() As Char              'INTEGER 3 
            ''' <summary>
            ''' Rfu is the last field and marshals as a single character, which closes the 198-byte
            ''' record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Rfu() As Char              'STRING 128 
            ' ________________________________________________________ 
            '   
            '       Marshalling layer into string object
            '   
            ' -------------------------------------------------------- 
            Friend Function AsString() As String
                Dim sz As Integer
                Try
                    '
                    sz = Marshal.SizeOf(Me)
                    ' The buffer length equals the marshalled size, so the resulting string has
                    ' one character per byte: 198 for this layout.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim nPtr As IntPtr = Marshal.AllocHGlobal(sz)
                    '
                    Try
                        ' StructureToPtr writes each Char array as ANSI bytes in field order into
                        ' the block just allocated.
                        Marshal.StructureToPtr(Me, nPtr, True)
                        Marshal.Copy(nPtr, byteArray, 0, sz)
                    Finally
                        ' Freeing in the Finally block releases the unmanaged memory even when
                        ' StructureToPtr or Copy throws.
                        Marshal.FreeHGlobal(nPtr)
                    End Try
                    '
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Returns a new HPStruct read from str and leaves Me unchanged, which is why the
            ''' caller assigns the result back to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Dim sz As Integer
                Try
                    sz = Marshal.SizeOf(Me)
                    ' The copy is made in the system ANSI code page. PtrToStructure then reads
                    ' Marshal.SizeOf(HPStruct) bytes from it, so a shorter str is first padded with
                    ' spaces to one full record.
                    Dim nPtr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(sz)))
                    Dim o As HPStruct
                    ' PtrToStructure creates each Char array at its SizeConst length and fills it
                    ' from consecutive bytes. Characters past the 198th in a longer str are never
                    ' read.
                    o = CType(Marshal.PtrToStructure(nPtr, Me.GetType), HPStruct)
                    ' The ANSI copy can be released here because the returned structure now holds
                    ' its own arrays.
                    Marshal.FreeHGlobal(nPtr)
                    Return o
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ' ________________________________________________________ 
            '   
            '       Marshalling backing layer: Data conversions
            '   
            ' -------------------------------------------------------- 
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The fallback length is the HP record size, 198 bytes.
                    Dim sz As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A missing array yields an all-space string of that record length instead
                        ' of an error.
                        Return New String(CChar(Space(1)), sz)
                    End If
                    '
                    Dim str As String = ""
                    ' Each byte becomes one character through Chr, which maps bytes above 127
                    ' through the system ANSI code page. This matches the ANSI copy that
                    ' FromString makes, so text survives the round trip one character per byte.
                    For Each ch As Byte In byteArray
                        str = str & Chr(ch).ToString
                    Next
                    Return str
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding gives two little-endian UTF-16 bytes per character, so the
                    ' result is twice the string length and is not the inverse of
                    ' ByteArrayToString, which reads one byte per character.
                    Dim enc As New UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The QDBI record is wider: its Char arrays add up to 237 bytes. It has no DiNo, YrNo,
            ''' XDd or Rfu fields, and VeAddrNo follows VeNo here.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend RefDist() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend RefYear() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend No() As Char              'STRING 12 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateEnt() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DatePaid() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend WrNo() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateStamp() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Desc() As Char              'STRING 30 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend VeNo() As Char              'STRING 6 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend VeAddrNo() As Char              'STRING 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=50)> Friend Acctclass() As Char              'STRING 40 
            ''' <summary>
            ''' Money fields take 16 characters here against 8 in HPStruct, and they are read by
            ''' QDBISignedNumToVar rather than COMP3ToVar.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> Friend Amount() As Char              'MONEY 3.2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Batch() As Char              'INTEGER 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Flag() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Hold() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=7)> Friend UTrate() As Char              'COMPBIGDEC2 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=16)> Friend UAmount() As Char              'MONEY 3.2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb4() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend UOb2() As Char              'STRING 4 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Cm1099() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend DiscountPct() As Char              'COMPBIGDEC2 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend OverrideTrans() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Velposted() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DiscountFlag() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Filler() As Char              'STRING 1 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char              'MASTERFILEDATE 3 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char              'STRING 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char              'INTEGER 2 
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend PaymentDueDate() As Char              'MASTERFILEDATE 3 
            ' ________________________________________________________ 
            '   
            '       Marshalling layer into string object
            '   
            ' -------------------------------------------------------- 
            Friend Function AsString() As String
                Dim sz As Integer
                Try
                    '
                    sz = Marshal.SizeOf(Me)
                    ' Sized from the QDBI layout, so the bytes passed on number 237, not the 198
                    ' of the HP record.
                    Dim byteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim nPtr As IntPtr = Marshal.AllocHGlobal(sz)
                    '
                    Try
                        Marshal.StructureToPtr(Me, nPtr, True)
                        Marshal.Copy(nPtr, byteArray, 0, sz)
                    Finally
                        ' Freeing in the Finally block releases the unmanaged memory even when
                        ' marshalling fails.
                        Marshal.FreeHGlobal(nPtr)
                    End Try
                    '
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(GLDSYS).Name & " and structure>" & GetType(CREDIT_MEMO).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
        ' MASTERFILE STRUCTURE
    End Structure

End Class
