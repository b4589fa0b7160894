' Converts a pay-position record between a fixed-width text form and a structured value by passing
' it through unmanaged memory. The nested HPStruct lays the record out as character-array fields.
' The order of the fields and their SizeConst counts fix where each field sits in the record.
' AsString marshals an instance into a byte buffer and turns each byte into one character.
' FromString goes the other way: it copies an ANSI string into unmanaged memory and marshals it
' back into a new HPStruct. The outer ObjectToString and StringToObject meet the
' IMasterfileRetriever contract by calling AsString and FromString overloads that also take a
' format string.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY

    Partial Public Structure D_PAY_POSITION
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Satisfies IMasterfileRetriever.ObjectToString by returning whatever the AsString
        ''' overload taking DataFormatString produces.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Satisfies IMasterfileRetriever.StringToObject by returning the result of the FromString
        ''' overload that takes both the text and the format string.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function


        ''' <summary>
        ''' Each field's SizeConst sets its width, and declaration order sets its offset. When every
        ''' character marshals as one byte, the widths add up to a 334-byte record. Reordering
        ''' fields, resizing one or inserting one shifts every later offset and changes the width
        ''' that both AsString and FromString use.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' The first three fields take bytes 0-1, byte 2 and bytes 3-11, so PpoYrNo starts at
            ''' offset 12.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoDiSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoSsn0 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PpoSsn As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoYrNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoSeqNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoPosSeqNo As Char()
            ''' <summary>
            ''' Starts at offset 18, after six 2-wide fields and the 9-wide and 1-wide fields before
            ''' it.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoJobCode As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoContractRev As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoContractEvent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoSched As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRange As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoStep As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoDaysYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoHoursDay As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoMonthsYear As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoFte As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoWorkCalendar As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoWorkLocation As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoBuNo As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoClass As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoLinkage As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoDateStart As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoDateEnd As Char()
            ''' <summary>
            ''' The run of 4-wide fields from here through PpoRetBonusPercentAmt covers offsets 76
            ''' to 111.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoPayBase As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRetBase As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoPayBonus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRetBonus As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoPayBonusAddtl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRetBonusAddtl As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoPayBonusPercent As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoPayBonusPercentAmt As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRetBonusPercentAmt As Char()
            ''' <summary>
            ''' The ten 6-wide code slots start at offset 112 and take 60 bytes. The pay slots
            ''' follow at 172 and the ret slots at 212, each group 40 bytes.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoBonusCode_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusPay_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoBonusRet_10 As Char()
            ''' <summary>
            ''' The four 1-wide fields here take offsets 252 to 255, and the 16-wide field after
            ''' them runs from 256 to 271.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoActive As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoPayBaseOver As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoRetBaseOver As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoManualCompute As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16)> Friend PpoRfuFlags As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRateHr As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoRateDa As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoPositNoDoNotUse As Char()
            ''' <summary>
            ''' The ten 1-wide rate-type slots start at offset 286, and the eight 1-wide code slots
            ''' after them start at 296.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_9 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoBonusRateType_10 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_1 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_2 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_3 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_4 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_5 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_6 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_7 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend PpoFteCode_8 As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PpoCellType As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PpoCellValue As Char()
            ''' <summary>
            ''' Sits at offset 312. The three 4-wide audit fields after it close the record at byte
            ''' 334.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10)> Friend PpoRfu As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoAuditId As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoAuditDate As Char()
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PpoAuditTime As Char()


            'this routine will take the structure and convert it to a simple string
            Friend Function AsString() As String
                ' AsString produces one character per marshaled byte, so the string's length
                ' equals the unmanaged width of HPStruct.
                Dim strContent As String
                Dim bytes As Byte()
                Dim size As Integer
                Dim ptr As IntPtr

                Try
                    ' Passing Me boxes the structure. SizeOf reports its unmanaged width, the sum
                    ' of the SizeConst counts, and that value sizes both the byte array and the
                    ' buffer.
                    size = Marshal.SizeOf(Me)
                    ReDim bytes(Marshal.SizeOf(Me) - 1)
                    ' The buffer must be at least the marshaled width, or StructureToPtr would
                    ' write past its end.
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        ' Each char array is written into the buffer at its layout offset. Copy
                        ' then moves exactly size bytes into the managed array.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        ' Freeing in Finally releases the unmanaged buffer even when the marshal
                        ' or copy step throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    ' Turns the bytes into text one byte at a time. For example, a 334-byte buffer
                    ' gives a 334-character string.
                    strContent = ByteArrayToString(bytes)

                    Return strContent
                Catch ex As Exception
                    ' MsgBox is modal, so the caller waits until it is dismissed. The exception
                    ' thrown next keeps the original message and stack trace only as text, not as
                    ' an inner exception.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Builds and returns a new HPStruct from str. The current instance is read only for
            ''' its size and type, and it is never changed.
            ''' </summary>
            Friend Function FromString(str As String) As HPStruct
                Dim pstruct As HPStruct, size As Integer
                Dim ptr As IntPtr

                Try
                    size = Marshal.SizeOf(Me)
                    ' A Nothing str is passed through without padding. PadRight only lengthens, so
                    ' a string longer than size keeps its length. PtrToStructure then reads only
                    ' the first size bytes, and characters past the record width are dropped.
                    ptr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure reads the full record width from the buffer, so a shorter str
                    ' was padded with spaces to that many characters above. A new value is
                    ' returned, and this instance only supplies the type.
                    pstruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    ' The ANSI copy is released once PtrToStructure has copied its bytes into the
                    ' managed value.
                    Marshal.FreeHGlobal(ptr)

                    ' Assigning to the function name and then returning it gives the same result
                    ' as returning pstruct directly.
                    FromString = pstruct
                    Return FromString
                Catch ex As Exception
                    ' Uses the same modal message box and wrapped ApplicationException as
                    ' AsString, with this method's name in the text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so the output length equals the
            ''' input length.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As [String]
                Dim temp As System.Text.StringBuilder
                Dim tempb As Byte
                Try
                    ' The fallback width is taken from the marshaled size of sHPInt, and the
                    ' Nothing case below uses it.
                    Dim lenstruct As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' For a Nothing array, returns a string of spaces as long as lenstruct
                        ' instead of raising an error.
                        Return New [String](Space(1), lenstruct)
                    End If

                    temp = New System.Text.StringBuilder

                    ' Chr maps bytes 0-127 to the matching ASCII characters and bytes above 127
                    ' through the current ANSI code page. For example, the byte 65 becomes "A".
                    For Each tempb In byteArray
                        temp.Append(Chr(tempb))
                    Next

                    Return temp.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian with two bytes per character, so "AB" gives the
            ''' four bytes 65, 0, 66, 0. This output is twice as long as the one-byte-per-character
            ''' text that ByteArrayToString builds.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PAY_POSITION.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure


    End Structure

End Class
