' Converts D_FIELD_MAP values to and from fixed-width record strings in one of two layouts, chosen
' by a format name: QDBI, or the HP layout for any other name. AsString encodes each public field
' to its slot width and stores it in the internal structure sQDBIInt or sHPInt, then marshals that
' structure into a string. FromString goes the other way: it marshals a string into the same
' internal structure and decodes each slot into a new D_FIELD_MAP. GetSize and ByteArrayToString
' are Shared and read these internal structures, so they are shared fields, and each conversion
' overwrites the image the previous one left. The IMasterfileRetriever members only forward to
' AsString and FromString, and each helper reports a failure by showing a message box and then
' throwing an ApplicationException with the same text.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class BDEVOL

    Partial Structure D_FIELD_MAP
        Implements IMasterfileRetriever

        '********************* Begin Public Structures, Fields, and Properties *******************************

        'Variables

        'Return the size of the HP or QDBI Structure in bytes
        Public Overloads Shared Function GetSize(ByVal DataFormatString As String) As Integer

            ' GetSize returns the marshaled byte count of the chosen internal structure, worked
            ' out by Marshal.SizeOf from its MarshalAs layout, which is also the length of the
            ' record strings that AsString produces and FromString expects.
            Dim size As Integer

            ' As in AsString and FromString, the format name is trimmed and upper-cased here,
            ' so "qdbi" or " QDBI" returns the QDBI size. Any name other than QDBI
            ' gives the HP size.
            If (Trim(UCase(DataFormatString)) = "QDBI") Then

                Try

                    size = Marshal.SizeOf(sQDBIInt)
                    Return size

                Catch ex As Exception

                    ' The original exception is not attached as InnerException, so its message and
                    ' stack trace survive only inside this text, and the same holds for every
                    ' catch block below.
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & _
                                      ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & _
                                      ex.StackTrace.ToString))

                End Try

            Else

                Try

                    ' The HP widths declared in HPStruct add up to 56 characters, and that is the
                    ' value callers get here.
                    size = Marshal.SizeOf(sHPInt)
                    Return size

                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & _
                                      ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                                      "  message>" & ex.Message.ToString & "<stacktrace>" & _
                                      ex.StackTrace.ToString))

                End Try

            End If

        End Function
        'Public AsString creates a string from the structure in accordance with the specified DataFormatString
        'and returns the string
        Public Overloads Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim DataFormatInt As String

            'Modify the data format
            DataFormatInt = Trim(UCase(DataFormatString))

            ' Only the text QDBI, after trimming and upper-casing, selects the QDBI branch. An
            ' empty name, a Nothing name or any other name takes the HP branch.
            If (DataFormatInt = "QDBI") Then

                Try

                    'put variables into internal structure

                    With sQDBIInt

                        ' Each text field follows one pattern. Nothing becomes blanks of the slot
                        ' width; otherwise the value is right-padded with spaces before its
                        ' converter. PadRight never shortens a string, so a longer value reaches
                        ' the converter at its full length.
                        If (Not IsNothing(DiNo)) Then
                            ' DiNo is three characters wide in QDBI and two in HP. For example,
                            ' "7" becomes "7" plus two spaces before InflateString is called with
                            ' 3 and "0".
                            .DiNo = InflateString(DiNo.PadRight(3), 3, "0", False)
                        Else
                            .DiNo = InflateString(Space(3), 3, "0", False)
                        End If
                        If (Not IsNothing(YrNo)) Then
                            ' The year is padded to four characters and converted with the pattern
                            ' XXXX, to match the four-character QDBI YrNo slot. FromString reads
                            ' it back with the pattern XX.
                            .YrNo = VBStrToQDBIYear(YrNo.PadRight(4), "XXXX")
                        Else
                            .YrNo = VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If (Not IsNothing(FldNo)) Then
                            ' FldNo is padded to only one character, but it is converted at width
                            ' 2, which is the width of the FldNo array in both layouts.
                            .FldNo = VBStrToHPStr(FldNo.PadRight(1), 2)
                        Else
                            .FldNo = VBStrToHPStr(Space(1), 2)
                        End If
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If (Not IsNothing(FldVal)) Then
                            ' For example, FldVal "ABC" becomes "ABC" followed by five spaces
                            ' before conversion at width 8. The QDBI layout has no DiNo2, YrNo2 or
                            ' FldNo2 slots, so those public fields are not written in this branch.
                            .FldVal = VBStrToHPStr(FldVal.PadRight(8), 8)
                        Else
                            .FldVal = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(NextYrVal1)) Then
                            .NextYrVal1 = VBStrToHPStr(NextYrVal1.PadRight(8), 8)
                        Else
                            .NextYrVal1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(NextYrVal2)) Then
                            .NextYrVal2 = VBStrToHPStr(NextYrVal2.PadRight(8), 8)
                        Else
                            .NextYrVal2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(ReportVal)) Then
                            .ReportVal = VBStrToHPStr(ReportVal.PadRight(8), 8)
                        Else
                            .ReportVal = VBStrToHPStr(Space(8), 8)
                        End If
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If (Not IsNothing(AuditId)) Then
                            ' AuditId takes eight characters in QDBI but only four in the HP
                            ' branch below.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(8), 8)
                        Else
                            .AuditId = VBStrToHPStr(Space(8), 8)
                        End If
                        ' The date and time go through numeric converters instead of the string
                        ' padding. The time passes 8 and 0 here, as it does to VarToCOMP in the HP
                        ' branch.
                        .AuditDate = VBDateToHPUnsignedNum(AuditDate)
                        .AuditTime = VarToHPUnsignedNum(AuditTime, 8, 0)

                    End With

                    'Return the string
                    AsString = sQDBIInt.AsString()

                Catch ex As Exception

                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            Else

                Try

                    'put variables into internal structure
                    With sHPInt

                        ' Every HP key field, the second set DiNo2, YrNo2 and FldNo2 included, is
                        ' two characters wide. So a one-character DiNo such as "7" is sent to
                        ' VBStrToHPStr as "7" plus one space.
                        If (Not IsNothing(DiNo)) Then
                            .DiNo = VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not IsNothing(YrNo)) Then
                            .YrNo = VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not IsNothing(FldNo)) Then
                            .FldNo = VBStrToHPStr(FldNo.PadRight(2), 2)
                        Else
                            .FldNo = VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not IsNothing(DiNo2)) Then
                            .DiNo2 = VBStrToHPStr(DiNo2.PadRight(2), 2)
                        Else
                            .DiNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not IsNothing(YrNo2)) Then
                            .YrNo2 = VBStrToHPStr(YrNo2.PadRight(2), 2)
                        Else
                            .YrNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        If (Not IsNothing(FldNo2)) Then
                            .FldNo2 = VBStrToHPStr(FldNo2.PadRight(2), 2)
                        Else
                            .FldNo2 = VBStrToHPStr(Space(2), 2)
                        End If
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If (Not IsNothing(FldVal)) Then
                            .FldVal = VBStrToHPStr(FldVal.PadRight(8), 8)
                        Else
                            .FldVal = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(NextYrVal1)) Then
                            .NextYrVal1 = VBStrToHPStr(NextYrVal1.PadRight(8), 8)
                        Else
                            .NextYrVal1 = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(NextYrVal2)) Then
                            .NextYrVal2 = VBStrToHPStr(NextYrVal2.PadRight(8), 8)
                        Else
                            .NextYrVal2 = VBStrToHPStr(Space(8), 8)
                        End If
                        If (Not IsNothing(ReportVal)) Then
                            .ReportVal = VBStrToHPStr(ReportVal.PadRight(8), 8)
                        Else
                            .ReportVal = VBStrToHPStr(Space(8), 8)
                        End If
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        If (Not IsNothing(AuditId)) Then
                            ' The HP AuditId slot holds four characters, so a QDBI-sized
                            ' eight-character id does not fit here whole.
                            .AuditId = VBStrToHPStr(AuditId.PadRight(4), 4)
                        Else
                            .AuditId = VBStrToHPStr(Space(4), 4)
                        End If
                        ' AuditDate and AuditTime fill four-character HP slots through the COMP
                        ' converters. FromString decodes them with COMPToVBDate and COMPToVar.
                        .AuditDate = VBDateToCOMP(AuditDate)
                        .AuditTime = VarToCOMP(AuditTime, 8, 0)

                    End With

                    'Return the string
                    AsString = sHPInt.AsString()

                Catch ex As Exception

                    MsgBox("Error in public AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in public AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            End If

        End Function
        'Public FromString creates a structure from a string in accordance with the specified DataFormatString
        'and returns the structure
        Public Overloads Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_FIELD_MAP

            Try

                ' The decoded values go into a fresh D_FIELD_MAP, so the fields of the value this
                ' is called on stay as they were. Only the shared sQDBIInt or sHPInt is replaced
                ' by the parse.
                Dim NewD_FIELD_MAP As D_FIELD_MAP = New D_FIELD_MAP
                Dim DataFormatInt As String

                'Modify the data format
                DataFormatInt = Trim(UCase(DataFormatString))

                If (DataFormatInt = "QDBI") Then

                    'put string into internal structure
                    sQDBIInt = sQDBIInt.FromString(str)

                    'put internal structure into public structure
                    With sQDBIInt
                        ' DeflateString is the counterpart of the InflateString call in AsString.
                        ' Here it is given 2 and "0" where AsString gave 3 and "0".
                        NewD_FIELD_MAP.DiNo = DeflateString(.DiNo, 2, "0", True)
                        ' The four-character QDBI year is read back with the two-character pattern
                        ' XX, while AsString wrote it with XXXX.
                        NewD_FIELD_MAP.YrNo = QDBIYearToVBStr(.YrNo, "XX")
                        NewD_FIELD_MAP.FldNo = HPStrToVBStr(.FldNo)
                        ' The QDBI record has no second key, so DiNo2, YrNo2 and FldNo2 are copied
                        ' from the same DiNo, YrNo and FldNo slots as the first key.
                        NewD_FIELD_MAP.DiNo2 = DeflateString(.DiNo, 2, "0", True)
                        NewD_FIELD_MAP.YrNo2 = QDBIYearToVBStr(.YrNo, "XX")
                        NewD_FIELD_MAP.FldNo2 = HPStrToVBStr(.FldNo)
                        NewD_FIELD_MAP.FldVal = HPStrToVBStr(.FldVal)
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        NewD_FIELD_MAP.NextYrVal1 = HPStrToVBStr(.NextYrVal1)
                        NewD_FIELD_MAP.NextYrVal2 = HPStrToVBStr(.NextYrVal2)
                        NewD_FIELD_MAP.ReportVal = HPStrToVBStr(.ReportVal)
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        NewD_FIELD_MAP.AuditId = HPStrToVBStr(.AuditId)
                        ' The date and time are decoded with the HPUnsignedNum converters, which
                        ' mirror the VBDateToHPUnsignedNum and VarToHPUnsignedNum calls in
                        ' AsString.
                        NewD_FIELD_MAP.AuditDate = HPUnsignedNumToVBDate(.AuditDate)
                        NewD_FIELD_MAP.AuditTime = HPUnsignedNumToVar(.AuditTime, 0)

                    End With

                Else

                    'put string into internal structure
                    sHPInt = sHPInt.FromString(str)

                    'put internal structure into public structure
                    With sHPInt
                        ' In the HP layout each public field has its own slot, the second key
                        ' included, and every text slot is decoded by HPStrToVBStr.
                        NewD_FIELD_MAP.DiNo = HPStrToVBStr(.DiNo)
                        NewD_FIELD_MAP.YrNo = HPStrToVBStr(.YrNo)
                        NewD_FIELD_MAP.FldNo = HPStrToVBStr(.FldNo)
                        NewD_FIELD_MAP.DiNo2 = HPStrToVBStr(.DiNo2)
                        NewD_FIELD_MAP.YrNo2 = HPStrToVBStr(.YrNo2)
                        NewD_FIELD_MAP.FldNo2 = HPStrToVBStr(.FldNo2)
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        NewD_FIELD_MAP.FldVal = HPStrToVBStr(.FldVal)
                        NewD_FIELD_MAP.NextYrVal1 = HPStrToVBStr(.NextYrVal1)
                        NewD_FIELD_MAP.NextYrVal2 = HPStrToVBStr(.NextYrVal2)
                        NewD_FIELD_MAP.ReportVal = HPStrToVBStr(.ReportVal)
                        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                        NewD_FIELD_MAP.AuditId = HPStrToVBStr(.AuditId)
                        NewD_FIELD_MAP.AuditDate = COMPToVBDate(.AuditDate)
                        NewD_FIELD_MAP.AuditTime = COMPToVar(.AuditTime, 0)

                    End With

                End If

                ' The structure is returned by value, so the caller gets its own copy of the
                ' decoded fields.
                Return NewD_FIELD_MAP

            Catch ex As Exception

                MsgBox("Error in Public FromString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                       "  message>" & ex.Message.ToString & "<stacktrace>" & _
                       ex.StackTrace.ToString)
                Throw (New ApplicationException("Error in Public FromString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                       "  message>" & ex.Message.ToString & "<stacktrace>" & _
                       ex.StackTrace.ToString))

            End Try

        End Function
        '********************* End Public Structures, Fields, and Properties *******************************


        '********************* Begin Internal Structures, Fields, and Properties *******************************

        'Variables
        Private Structure HPStruct
            '.NET returns the Value of 0 for Marshal.PtrToStructure(intptr,Type)

            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
            ''' <summary>
            ''' Fields are marshaled in declaration order as fixed-length character arrays, one byte
            ''' each. The order and the sizeconst values therefore define the record. The six
            ''' 2-character keys sit at offsets 0 to 11, FldVal at 12, NextYrVal1 at 20, NextYrVal2
            ''' at 28, ReportVal at 36, and AuditId, AuditDate and AuditTime at 44, 48 and 52.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FldNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend YrNo2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FldNo2() As Char
            '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FldVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NextYrVal1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NextYrVal2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReportVal() As Char
            ''' <summary>
            ''' Changing any sizeconst here changes GetSize and shifts every later field, in both
            ''' AsString and FromString, so stored records would no longer line up.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend AuditTime() As Char

            'Public AsString creates a string from an image of the structure in memory and
            'returns the string
            Friend Function AsString() As String

                Try

                    Dim intSize As Integer
                    Dim intptrStruct As IntPtr
                    Dim arrByte() As Byte

                    'Marshal to IntPtr
                    intSize = Marshal.SizeOf(Me)
                    ' The managed buffer and the unmanaged block get the same marshaled size, so
                    ' Marshal.Copy moves the whole image, one byte per character.
                    ReDim arrByte(Marshal.SizeOf(Me) - 1)
                    intptrStruct = Marshal.AllocHGlobal(intSize)
                    Try
                        ' StructureToPtr writes the fields into the block in layout order. The
                        ' Finally frees the block even if the write or the copy throws.
                        Marshal.StructureToPtr(Me, intptrStruct, True)
                        Marshal.Copy(intptrStruct, arrByte, 0, intSize)
                    Finally
                        Marshal.FreeHGlobal(intptrStruct)
                    End Try
                    ' ByteArrayToString turns each byte into one character, which gives a
                    ' 56-character string for this layout.
                    Return ByteArrayToString(arrByte)

                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            End Function
            'Public FromString creates a structure from a string and returns the structure
            Friend Overloads Function FromString(ByVal str As String) As HPStruct

                Try

                    Dim intSize As Integer
                    Dim intptrStruct As IntPtr

                    'Marshal to IntPtr
                    intSize = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi makes an ANSI copy of str, one byte per character.
                    ' PtrToStructure then splits that copy into the fixed-width fields in
                    ' declaration order, so a shorter str is first padded with spaces to one
                    ' whole record.
                    intptrStruct = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    ' PtrToStructure reads exactly intSize bytes, so any characters beyond one
                    ' record in a longer str are ignored. For example, "0123" is padded to 56
                    ' characters and yields DiNo "01", YrNo "23" and blanks in every other field.
                    FromString = CType(Marshal.PtrToStructure(intptrStruct, Me.GetType), HPStruct)
                    ' Freeing the ANSI copy right after the read is enough, because PtrToStructure
                    ' has already copied the bytes into the managed arrays.
                    Marshal.FreeHGlobal(intptrStruct)

                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            End Function
            ''' <summary>
            ''' Shared helper that builds a string holding one character per byte. It reads no
            ''' instance state, and it sizes its blank result from the HP layout.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try

                    Dim intSize As Integer

                    ' The blank result for a Nothing array is always the HP record length,
                    ' whatever layout the bytes would have come from.
                    intSize = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then
                        ' Space(1) converts to its single space character for the New String
                        ' constructor, which produces intSize spaces.
                        Return New String(Space(1), intSize)
                    Else
                        Dim b As Byte
                        Dim sb As New System.Text.StringBuilder()
                        For Each b In byteArray
                            ' Chr turns each byte value into one character, so the string length
                            ' equals the array length. For example, a 56-byte image gives 56
                            ' characters.
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If

                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            End Function
            ''' <summary>
            ''' UnicodeEncoding produces UTF-16 with two bytes per character. Its output is
            ''' therefore twice the string length, unlike the one-byte-per-character images that
            ''' AsString and FromString work with.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try

                    Dim encoding As New System.Text.UnicodeEncoding
                    Return encoding.GetBytes(str)

                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString)
                    Throw (New ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_FIELD_MAP." & _
                           "  message>" & ex.Message.ToString & "<stacktrace>" & _
                           ex.StackTrace.ToString))

                End Try

            End Function

        End Structure
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' The QDBI record layout, in declaration order, is a 3-character DiNo, a 4-character
            ''' YrNo, a 2-character FldNo and then seven 8-character fields, so the fields listed
            ''' here come to 65 characters. The outer methods fill and read it through its AsString
            ''' and FromString, and GetSize measures it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=3)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend FldNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend FldVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NextYrVal1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend NextYrVal2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend ReportVal() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend AuditTime() As Char

        End Structure

#Region " Implements IMasterfileRetriever "

        ''' <summary>
        ''' Serializes the fields of this value through AsString. The obj argument is not read, so
        ''' the call must be made on the value that is to be converted.
        ''' </summary>
        Public Function ObjectToString(obj As IMasterfileRetriever, DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString

            Return AsString(DataFormatString)

        End Function

        ''' <summary>
        ''' Parses the string into a new D_FIELD_MAP and returns it boxed as IMasterfileRetriever.
        ''' The value the call is made on is left unchanged, apart from the shared internal
        ''' structure.
        ''' </summary>
        Public Function StringToObject(str As String, DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject

            Return FromString(str, DataFormatString)

        End Function

#End Region

    End Structure

End Class
