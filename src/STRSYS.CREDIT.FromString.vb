' Converts a fixed-width CREDIT record string into a CREDIT value, reading it through either a
' 341-character QDBI layout or a 358-character HP layout. CREDIT.FromString picks the layout from
' the format name. The nested structure's FromString then copies the string into unmanaged memory
' and marshals it back as fixed-length char arrays, and the result is stored in sQDBIInt or
' sHPInt. Each raw field is then decoded into the matching CREDIT member through QSSHPNET helpers.
' The nested AsString methods run the other way, marshalling a layout to bytes and turning each
' byte into one character. Every Try block here shows a message box and then rethrows as an
' ApplicationException, so a failure waits on a dialog before the caller sees the exception.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text

Partial Public Class STRSYS

#Region "CREDIT STRUCTURE"
    Partial Public Structure CREDIT
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new CREDIT rather than changing this one. Besides the returned
        ''' value, the only state it writes is sQDBIInt or sHPInt, which keep the raw layout of the
        ''' last string parsed.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As CREDIT
            '----------------------------------------------------------------------------------------
            'PURPOSE: To convert a datastream to a structure.  the datastream may be a string as HP3000
            'Binary or QBDI String.
            '----------------------------------------------------------------------------------------
            Dim TempStruct As New CREDIT(Nothing)
            Dim DataFormat As String

            Try

                ' Trimming and upper-casing make the choice case- and space-insensitive, so " qdbi
                ' " becomes "QDBI" and selects the QDBI branch.
                DataFormat = Trim(UCase(DataFormatString))

                ' Only "QDBI" selects the QDBI layout; any other format name, whatever it is, is
                ' read with the HP layout.
                Select Case DataFormat
                    Case "QDBI"

                        ' The string is split into the 341-character QDBI layout first, and each
                        ' CREDIT field is then decoded from those fixed slices.
                        sQDBIInt = sQDBIInt.FromString(str)

                        With sQDBIInt

                            ' The QDBI layout has no separate Ref1, Di, Sk or Si fields, so its
                            ' RefDiNo, RefWhNo and RefYrNo also fill RefDiNo1/RefWhNo1/RefYrNo1,
                            ' DiNo/WhNo/YrNo, SkDiNo/SkWhNo/SkYrNo and SiDist. Its RefDiNo is 3
                            ' characters and RefYrNo 4, against 2 each in the HP layout, and here
                            ' they go through DeflateString and QDBIYearToVBStr instead of
                            ' HPStrToVBStr.
                            TempStruct.RefDiNo = QSSHPNET.DeflateString(.RefDiNo, 2, "0", True) ' RefDiNo 
                            TempStruct.RefWhNo = QSSHPNET.HPStrToVBStr(.RefWhNo) ' RefWhNo 
                            TempStruct.RefYrNo = QSSHPNET.QDBIYearToVBStr(.RefYrNo, "XX") ' RefYrNo 
                            TempStruct.IsNo = QSSHPNET.HPStrToVBStr(.IsNo) ' IsNo
                            TempStruct.RefDiNo1 = QSSHPNET.DeflateString(.RefDiNo, 2, "0", True) ' RefDiNo  
                            TempStruct.RefWhNo1 = QSSHPNET.HPStrToVBStr(.RefWhNo) ' RefWhNo 
                            TempStruct.RefYrNo1 = QSSHPNET.QDBIYearToVBStr(.RefYrNo, "XX") ' RefYrNo 
                            ' IsNo1 is decoded as an unsigned number from the same six IsNo
                            ' characters that IsNo keeps as text.
                            TempStruct.IsNo1 = QSSHPNET.HPUnsignedNumToVar(.IsNo, 0) ' IsNo
                            TempStruct.LineNo = QSSHPNET.HPStrToVBStr(.LineNo)
                            TempStruct.DiNo = QSSHPNET.DeflateString(.RefDiNo, 2, "0", True) ' DiNo  
                            TempStruct.WhNo = QSSHPNET.HPStrToVBStr(.RefWhNo) ' WhNo 
                            TempStruct.YrNo = QSSHPNET.QDBIYearToVBStr(.RefYrNo, "XX") ' YrNo 
                            TempStruct.SkDiNo = QSSHPNET.DeflateString(.RefDiNo, 2, "0", True) ' SkDiNo  
                            TempStruct.SkWhNo = QSSHPNET.HPStrToVBStr(.RefWhNo) ' SkWhNo 
                            TempStruct.SkYrNo = QSSHPNET.QDBIYearToVBStr(.RefYrNo, "XX") ' SkYrNo 
                            TempStruct.SkNo = QSSHPNET.HPStrToVBStr(.SkNo) ' SkNo
                            TempStruct.SiDist = QSSHPNET.DeflateString(.RefDiNo, 2, "0", True) ' SiDist  
                            TempStruct.SiteNo = QSSHPNET.HPStrToVBStr(.SiteNo) ' SiteNo  
                            ' QDBI amounts are 12-character fields read with QDBISignedNumToVar,
                            ' while the HP branch reads 6-character fields of the same names with
                            ' other helpers.
                            TempStruct.OrderAmt = QSSHPNET.QDBISignedNumToVar(.OrderAmt, 2) ' OrderAmt    
                            TempStruct.Desc(0) = QSSHPNET.HPStrToVBStr(.Desc_1) ' Desc
                            TempStruct.Desc(1) = QSSHPNET.HPStrToVBStr(.Desc_2) ' Desc
                            TempStruct.Desc(2) = QSSHPNET.HPStrToVBStr(.Desc_3) ' Desc
                            TempStruct.UnitPrice = QSSHPNET.QDBISignedNumToVar(.UnitPrice, 4) ' UnitPrice  
                            TempStruct.Acctclass = QSSHPNET.HPStrToVBStr(.Acctclass) ' Acctclass
                            TempStruct.Surcharge = QSSHPNET.QDBISignedNumToVar(.Surcharge, 4) ' Surcharge  
                            TempStruct.SurchargeFlag = QSSHPNET.HPStrToVBStr(.SurchargeFlag)
                            TempStruct.RestockFeeFlag = QSSHPNET.HPStrToVBStr(.RestockFeeFlag)
                            TempStruct.RestockFeeAmt = QSSHPNET.QDBISignedNumToVar(.RestockFeeAmt, 2) ' RestockFeeAmt  
                            ' QDBI dates are 8-character fields read with HPUnsignedNumToVBDate,
                            ' where the HP layout holds 4 characters per date.
                            TempStruct.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(.DateStamp)
                            TempStruct.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(.DateAdded) ' DateAdded 
                            TempStruct.OprIdAdd = QSSHPNET.HPStrToVBStr(.OprIdAdd) ' OprIdAdd  
                            ' Zero and Rfu have no QDBI source, so on this branch they keep
                            ' whatever New CREDIT(Nothing) gave them.
                            TempStruct.TimeStamp = QSSHPNET.HPUnsignedNumToVar(.TimeStamp, 0)
                        End With
                    Case Else
                        ' The HP branch maps each layout field one-to-one onto the CREDIT field of
                        ' the same name, including Zero and Rfu.
                        sHPInt = sHPInt.FromString(str)

                        With sHPInt
                            TempStruct.RefDiNo = QSSHPNET.HPStrToVBStr(.RefDiNo) ' RefDiNo 
                            TempStruct.RefWhNo = QSSHPNET.HPStrToVBStr(.RefWhNo) ' RefWhNo 
                            TempStruct.RefYrNo = QSSHPNET.HPStrToVBStr(.RefYrNo) ' RefYrNo 
                            TempStruct.IsNo = QSSHPNET.HPStrToVBStr(.IsNo) ' IsNo
                            TempStruct.Zero = QSSHPNET.HPStrToVBStr(.Zero)
                            TempStruct.RefDiNo1 = QSSHPNET.HPStrToVBStr(.RefDiNo1) ' RefDiNo  
                            TempStruct.RefWhNo1 = QSSHPNET.HPStrToVBStr(.RefWhNo1) ' RefWhNo 
                            TempStruct.RefYrNo1 = QSSHPNET.HPStrToVBStr(.RefYrNo1) ' RefYrNo 
                            TempStruct.IsNo1 = QSSHPNET.HPStrToVBStr(.IsNo1) ' IsNo
                            TempStruct.LineNo = QSSHPNET.HPStrToVBStr(.LineNo)
                            TempStruct.DiNo = QSSHPNET.HPStrToVBStr(.DiNo) ' DiNo  
                            TempStruct.WhNo = QSSHPNET.HPStrToVBStr(.WhNo) ' WhNo 
                            TempStruct.YrNo = QSSHPNET.HPStrToVBStr(.YrNo) ' YrNo 
                            TempStruct.SkDiNo = QSSHPNET.HPStrToVBStr(.SkDiNo) ' SkDiNo  
                            TempStruct.SkWhNo = QSSHPNET.HPStrToVBStr(.SkWhNo) ' SkWhNo 
                            TempStruct.SkYrNo = QSSHPNET.HPStrToVBStr(.SkYrNo) ' SkYrNo 
                            TempStruct.SkNo = QSSHPNET.HPStrToVBStr(.SkNo) ' SkNo
                            TempStruct.SiDist = QSSHPNET.HPStrToVBStr(.SiDist) ' SiDist  
                            TempStruct.SiteNo = QSSHPNET.HPStrToVBStr(.SiteNo) ' SiteNo  
                            ' OrderAmt is read here as an unsigned value with 0 as the second
                            ' argument, whereas the QDBI branch reads it signed with 2.
                            TempStruct.OrderAmt = QSSHPNET.HPUnsignedNumToVar(.OrderAmt, 0) ' OrderAmt    
                            TempStruct.Desc(0) = QSSHPNET.HPStrToVBStr(.Desc_1) ' Desc
                            TempStruct.Desc(1) = QSSHPNET.HPStrToVBStr(.Desc_2) ' Desc
                            TempStruct.Desc(2) = QSSHPNET.HPStrToVBStr(.Desc_3) ' Desc
                            ' UnitPrice and Surcharge are both 6-character fields passed to
                            ' COMP3ToVar with 7 and 4, while RestockFeeAmt, also 6 characters, is
                            ' passed 9 and 2.
                            TempStruct.UnitPrice = QSSHPNET.COMP3ToVar(.UnitPrice, 7, 4) ' UnitPrice  
                            TempStruct.Acctclass = QSSHPNET.HPStrToVBStr(.Acctclass) ' Acctclass
                            TempStruct.Surcharge = QSSHPNET.COMP3ToVar(.Surcharge, 7, 4) ' Surcharge  
                            TempStruct.SurchargeFlag = QSSHPNET.HPStrToVBStr(.SurchargeFlag)
                            TempStruct.RestockFeeFlag = QSSHPNET.HPStrToVBStr(.RestockFeeFlag)
                            TempStruct.RestockFeeAmt = QSSHPNET.COMP3ToVar(.RestockFeeAmt, 9, 2) ' RestockFeeAmt  
                            ' The 4-character date and time fields go through the COMP helpers
                            ' rather than the text or COMP3 ones.
                            TempStruct.DateStamp = QSSHPNET.COMPToVBDate(.DateStamp)
                            TempStruct.DateAdded = QSSHPNET.COMPToVBDate(.DateAdded) ' DateAdded 
                            TempStruct.OprIdAdd = QSSHPNET.HPStrToVBStr(.OprIdAdd) ' OprIdAdd  
                            TempStruct.TimeStamp = QSSHPNET.COMPToVar(.TimeStamp, 0)
                            ' Rfu is set only on this branch, from the last 40 characters of the
                            ' HP record.
                            TempStruct.Rfu = QSSHPNET.HPStrToVBStr(.Rfu) ' Rfu
                        End With
                End Select

                Return TempStruct

            Catch excep As Exception
                ' The dialog is modal, so the exception below is raised only after a user
                ' dismisses it.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                ' Only the message and stack trace text are carried over; the original exception
                ' is not attached as InnerException, so callers cannot catch by its type.
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
            End Try

        End Function

        ''' <summary>
        ''' The obj argument is not read; the string always comes from this instance's own AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            '----------------------------------------------------------------------------------------
            'PURPOSE: implements the interface function
            '----------------------------------------------------------------------------------------
            Return Me.AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Because CREDIT is a structure, the result is a boxed copy, and callers must cast it back
        ''' to CREDIT to reach its fields.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            '----------------------------------------------------------------------------------------
            'PURPOSE: implements the interface function
            '----------------------------------------------------------------------------------------
            Return Me.FromString(str, DataFormatString)
        End Function

#Region "Structures to support conversion to / from strings"
        ''' <summary>
        ''' The fields are marshalled in declaration order, giving fixed offsets in a 358-character
        ''' record: IsNo starts at offset 6, Desc_1 at 62 and Rfu at 318. Reordering or resizing any
        ''' field shifts every field after it.
        ''' </summary>
        Private Structure HPStruct

            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiNo() As Char ' RefDiNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char ' RefWhNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYrNo() As Char ' RefYrNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend IsNo() As Char ' IsNo
            ''' <summary>
            ''' Zero is copied only by the HP branch of CREDIT.FromString.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Zero() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefDiNo1() As Char ' RefDiNo  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo1() As Char ' RefWhNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefYrNo1() As Char ' RefYrNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend IsNo1() As Char ' IsNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char ' DiNo  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend WhNo() As Char ' WhNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char ' YrNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkDiNo() As Char ' SkDiNo  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkWhNo() As Char ' SkWhNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SkYrNo() As Char ' SkYrNo 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char ' SkNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SiDist() As Char ' SiDist  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiteNo() As Char ' SiteNo  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend OrderAmt() As Char ' OrderAmt    
            ''' <summary>
            ''' The three 60-character description slices fill Desc(0), Desc(1) and Desc(2) in that
            ''' order.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend UnitPrice() As Char ' UnitPrice  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Acctclass() As Char ' Acctclass
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend Surcharge() As Char ' Surcharge  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SurchargeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RestockFeeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend RestockFeeAmt() As Char ' RestockFeeAmt  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateAdded() As Char ' DateAdded 
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend OprIdAdd() As Char ' OprIdAdd  
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TimeStamp() As Char
            ''' <summary>
            ''' Rfu occupies offsets 318 to 357, which closes the 358-character record.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=40)> Friend Rfu() As Char ' Rfu

            ''' <summary>
            ''' Serializes the layout back into a 358-character string in the same field order that
            ''' FromString reads.
            ''' </summary>
            Friend Function AsString() As String
                '----------------------------------------------------------------------------------------
                'PURPOSE: To format and convert Compuware demarcated byte array to string.
                '----------------------------------------------------------------------------------------
                Dim arraySize As Integer
                Dim byteArray() As Byte
                Dim StructPtr As IntPtr
                Try

                    ' Marshal.SizeOf gives the unmanaged size of the layout, the sum of all
                    ' SizeConst values.
                    arraySize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)

                    ' The unmanaged block is needed because StructureToPtr can only write to a
                    ' pointer; it is released in the Finally below.
                    StructPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        ' StructureToPtr writes each fixed char array into its slot in the
                        ' unmanaged block.
                        Marshal.StructureToPtr(Me, StructPtr, True)
                        Marshal.Copy(StructPtr, byteArray, 0, arraySize)
                    Finally
                        ' Freeing in Finally releases the block even when StructureToPtr or Copy
                        ' fails.
                        Marshal.FreeHGlobal(StructPtr)
                    End Try

                    ' Each byte becomes one character, so the result has exactly as many
                    ' characters as the layout has bytes.
                    Return STRSYS.CREDIT.HPStruct.ByteArrayToString(byteArray)

                Catch excep As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                        "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                        "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a string into the HP layout by copying it as ANSI text into unmanaged memory
            ''' and marshalling that memory back into the char arrays.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STRSYS.CREDIT.HPStruct
                '----------------------------------------------------------------------------------------
                'PURPOSE: To convert a HP3000 Binary Formatted String to record structure
                '----------------------------------------------------------------------------------------
                Dim arraySize As Integer
                Dim StructPtr As IntPtr
                Dim tempStructure As STRSYS.CREDIT.HPStruct
                Try
                    ' arraySize is 358 for this layout, the length the input is padded to.
                    arraySize = Marshal.SizeOf(Me)

                    ' Nothing is passed to StringToHGlobalAnsi as is, because PadRight cannot be
                    ' called on Nothing.
                    StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))

                    ' PtrToStructure reads exactly the 358-character HP layout from the start of
                    ' the buffer. A shorter string is therefore padded with spaces to 358
                    ' characters, and anything after them is ignored.
                    tempStructure = CType(Marshal.PtrToStructure(StructPtr, Me.GetType), STRSYS.CREDIT.HPStruct)

                    ' The ANSI copy is no longer needed once PtrToStructure has filled the new
                    ' structure.
                    Marshal.FreeHGlobal(StructPtr)
                    Return tempStructure

                Catch excep As Exception
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into a string with one character per byte, used by AsString.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                '----------------------------------------------------------------------------------------
                'PURPOSE: To convert from System.byte[] to HP3000 Binary Formatted String
                '----------------------------------------------------------------------------------------
                Try
                    ' The record size is read from sHPInt and used only for the Nothing case
                    ' below.
                    Dim recordSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)

                    If (byteArray Is Nothing) Then
                        ' A Nothing array yields a blank record of the full layout length, e.g.
                        ' 358 spaces.
                        Return New String(CChar(Space(1)), recordSize)
                    Else
                        Dim stringBuilder As New System.Text.StringBuilder()
                        For Each singleByte As Byte In byteArray
                            ' Chr maps byte values 0 to 127 to the same ASCII characters, so byte
                            ' 65 becomes "A". Values 128 to 255 are mapped through the current
                            ' ANSI code page.
                            stringBuilder.Append(Chr(CShort(singleByte)))
                        Next
                        Return stringBuilder.ToString
                    End If

                Catch excep As Exception
                    MsgBox("Error in ByteArrayToString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes a string as UTF-16 little-endian bytes with no preamble, two bytes per
            ''' character.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                '----------------------------------------------------------------------------------------
                'PURPOSE: To convert Compuware demarcated string to byte array.
                '----------------------------------------------------------------------------------------
                Dim encoding As New System.Text.UnicodeEncoding()

                Try
                    ' "AB" gives the four bytes 65, 0, 66, 0. This is not the
                    ' one-byte-per-character mapping that ByteArrayToString reverses, so passing
                    ' this output to it would double the string length. A Nothing argument makes
                    ' GetBytes throw, which lands in the handler below.
                    Return encoding.GetBytes(str)

                Catch excep As Exception
                    MsgBox("Error in StringToByteArray.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function
        End Structure '------>sHPInt
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI layout totals 341 characters in declaration order: RefDiNo at offset 0 is 3
            ''' characters, IsNo starts at 9, Desc_1 at 41 and TimeStamp at 333.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend RefDiNo() As Char ' RefDiNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend RefWhNo() As Char ' RefWhNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RefYrNo() As Char ' RefYrNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend IsNo() As Char ' IsNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend LineNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend SkNo() As Char ' SkNo
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend SiteNo() As Char ' SiteNo
            ''' <summary>
            ''' OrderAmt, UnitPrice, Surcharge and RestockFeeAmt take 12 characters each here, twice
            ''' their HP width.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend OrderAmt() As Char ' OrderAmt
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=60)> Friend Desc_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend UnitPrice() As Char ' UnitPrice
            ''' <summary>
            ''' Acctclass is 50 characters here against 40 in the HP layout, and both are decoded
            ''' with HPStrToVBStr.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend Acctclass() As Char ' Acctclass
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend Surcharge() As Char ' Surcharge
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend SurchargeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend RestockFeeFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend RestockFeeAmt() As Char ' RestockFeeAmt
            ''' <summary>
            ''' DateStamp, DateAdded, OprIdAdd and TimeStamp are 8 characters each, closing the
            ''' record at offset 341.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStamp() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateAdded() As Char ' DateAdded
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend OprIdAdd() As Char ' OprIdAdd
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TimeStamp() As Char

            ''' <summary>
            ''' Works like HPStruct.AsString but over the 341-character QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                '----------------------------------------------------------------------------------------
                'PURPOSE: To format and convert Compuware demarcated byte array to string.
                '----------------------------------------------------------------------------------------
                Dim arraySize As Integer
                Dim byteArray() As Byte
                Dim StructPtr As IntPtr
                Try
                    ' arraySize is 341 here, so the block and the byte array match the QDBI record
                    ' length.
                    arraySize = Marshal.SizeOf(Me)
                    ReDim byteArray(Marshal.SizeOf(Me) - 1)

                    StructPtr = Marshal.AllocHGlobal(arraySize)
                    Try
                        ' Each fixed char array is written into the unmanaged block at its QDBI
                        ' offset.
                        Marshal.StructureToPtr(Me, StructPtr, True)
                        Marshal.Copy(StructPtr, byteArray, 0, arraySize)
                    Finally
                        ' The block is freed whether or not the copy succeeds.
                        Marshal.FreeHGlobal(StructPtr)
                    End Try

                    ' The QDBI structure's own ByteArrayToString is used here, not the HPStruct
                    ' one, whose blank-record length is tied to the HP layout.
                    Return STRSYS.CREDIT.QDBIStruct.ByteArrayToString(byteArray)

                Catch excep As Exception
                    MsgBox("Error in Internal AsString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                        "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                        "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Parses a string into the QDBI layout the same way HPStruct.FromString does, padding
            ''' the input to 341 characters.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As STRSYS.CREDIT.QDBIStruct
                '----------------------------------------------------------------------------------------
                'PURPOSE: To convert a QDBI Formatted String to record structure
                '----------------------------------------------------------------------------------------
                Dim arraySize As Integer
                Dim StructPtr As IntPtr
                Dim tempStructure As STRSYS.CREDIT.QDBIStruct
                Try
                    ' arraySize is 341, so a 358-character HP record passed here is read only up
                    ' to its 341st character, under the QDBI field boundaries.
                    arraySize = Marshal.SizeOf(Me)

                    ' As in the HP version, Nothing is passed on without padding.
                    StructPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(arraySize)))

                    ' The same rule applies to the QDBI layout: a shorter string is padded with spaces
                    ' to 341 characters, and anything past them is ignored.
                    tempStructure = CType(Marshal.PtrToStructure(StructPtr, Me.GetType), STRSYS.CREDIT.QDBIStruct)

                    ' The unmanaged copy is released only on this successful path, after the
                    ' structure has been read out of it.
                    Marshal.FreeHGlobal(StructPtr)
                    Return tempStructure

                Catch excep As Exception
                    ' Like the other handlers, it blocks on a message box before rethrowing with
                    ' only the text of the original error.
                    MsgBox("Error in Internal FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>STRSYS and structure>CREDIT.  message>" & excep.Message.ToString & _
                                    "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End Function


        End Structure '------>sQDBIInt

#End Region


End Structure
#End Region

End Class
