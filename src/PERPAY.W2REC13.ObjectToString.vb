' Converts a fixed-width 1024-character record to and from a .NET string by marshaling a private
' structure of fixed-size character arrays through unmanaged memory. ObjectToString and
' StringToObject meet the IMasterfileRetriever contract by passing the format string on to
' AsString and FromString overloads that take it. The nested HPStruct does the byte work. Its
' AsString copies the fields into an unmanaged block and turns each byte into one character. Its
' FromString pads text to the record width, copies it to unmanaged memory and reads the fields
' back. Every helper shows failures in a message box and then rethrows them as
' ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.Encryption
Imports LorroZo.TELTANORNetBase
Imports LorroZo.Shared
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Structure W2REC13
        Implements IMasterfileRetriever

        ''' <summary>
        ''' The obj argument is never read, so the text always comes from this instance's own fields
        ''' and not from the object passed in.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function
        ''' <summary>
        ''' Both str and DataFormatString are passed through unchanged, and the result is handed
        ''' back typed as the interface.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

        ''' <summary>
        ''' Each field is a character array whose SizeConst fixes its width. VB structures are laid
        ''' out sequentially by default, and these arrays marshal as ANSI at one byte per character,
        ''' so declaration order is byte order. The widths add up to 1024 bytes. That total is the
        ''' objSize used by AsString and FromString, and it is the length of every record string.
        ''' </summary>
        Private Structure HPStruct
            ''' <summary>
            ''' DiNo takes offsets 0-1, Filler offset 2 and Ssn offsets 3-11. Inserting, removing or
            ''' resizing any field moves every later offset, and strings built with the old layout
            ''' would then be read into the wrong fields.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend Filler() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend EmpType() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=6)> Friend ExtrefNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend TaxYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=8)> Friend DateChanged() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=20)> Friend LastName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=12)> Friend FirstName() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend Mi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend Suffix() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=30)> Friend Street() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=18)> Friend City() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend State() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend ZipCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend ZipDash() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend ZipExt() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend PcNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend RetSystem() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PayLoc() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend PayLoc2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=4)> Friend BirthYear() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ExemSit() As Char
            ''' <summary>
            ''' EmpInfoRfu covers offsets 147-182. ControlDi therefore starts at offset 183, and the
            ''' one-character flags that follow end at offset 201.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=36)> Friend EmpInfoRfu() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend ControlDi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=5)> Friend ControlSeq() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend StateCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend HandEnteredFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend RetFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend SsnFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend W23pSlFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend RetplanFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend StatEmployee() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend RecordSource() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend StateGrossIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend SuffixIsValid() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend SuppressW2Print() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FlagRfu() As Char
            ''' <summary>
            ''' The amount block starts at offset 212, and each amount is 10 characters wide. For
            ''' example, FedGross is 212-221, FicaGross is 222-231 and Fica is 232-241.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FedGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FicaGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Fica() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend MedicareGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Medicare() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Fit() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Sit() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Sdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Eic() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CarAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FringeOther() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend NtxGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Gli() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Sui() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend NqpNon457() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Nqp457() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Eme() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend StateGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RetAddBack() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend DepCare() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend LocalGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend LocalTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend LocalGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend LocalTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LocalCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend LocalCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend DcCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend DcEmpe() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend DcEmpr() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend AddDcCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpe1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpr1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend AddDcCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpe2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpr2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=1)> Friend AddDcCode3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpe3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AddDcEmpr3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend SickPay() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Ret1Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Ret2Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Ret3Ts() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Section125() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend OtherNtx() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend UncollOasdi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend UncollMedi() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend CityCode1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=2)> Friend CityCode2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CityGross1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CityTax1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CityGross2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend CityTax2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend FitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EmployerHsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend SitAddbackGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Roth401k() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Roth403b() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EmployerMsa() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Seber() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend AdoptionBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend HireExemWages() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EmployerHealth() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend Roth457b() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend EmployerHealthAdj() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_1() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_2() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_3() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_4() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_5() As Char
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=10)> Friend RfuAmt_6() As Char
            ''' <summary>
            ''' Rfu covers offsets 844-1023, which brings the layout to exactly 1024 bytes. Its
            ''' SizeConst must change whenever another field grows or shrinks if the total width is
            ''' to stay the same.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, sizeconst:=180)> Friend Rfu() As Char
            ''' <summary>
            ''' Produces the record text in three steps. It marshals the structure into a freshly
            ''' allocated unmanaged block, copies that block into a managed byte array, and then
            ''' maps each byte to one character. The string length therefore always equals
            ''' Marshal.SizeOf, which is 1024.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    ' Both managed and unmanaged buffers required.
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    ' First, copy the struct into unmanaged memory.
                    Dim ptrData As IntPtr = Marshal.AllocHGlobal(objSize)
                    ' copy to allocated unmanaged memory area
                    Try
                        Marshal.StructureToPtr(Me, ptrData, True)
                        ' Copying into the managed array before any conversion lets the unmanaged
                        ' block be released right away, whether or not the conversion later
                        ' succeeds.
                        Marshal.Copy(ptrData, bytes, 0, objSize)
                    Finally
                        ' The Finally block frees the HGlobal block even when StructureToPtr or
                        ' Copy throws, so a failed marshal does not leak the allocation.
                        Marshal.FreeHGlobal(ptrData)
                    End Try
                    ' Each byte becomes exactly one character, so a 1024-byte buffer yields a
                    ' 1024-character string whose positions match the field offsets.
                    Return ByteArrayToString(bytes)
                Catch ex As Exception
                    ' MsgBox blocks until the user dismisses it, and only then is the exception
                    ' rethrown. The original exception reaches the caller only as text in the new
                    ' message and is not attached as InnerException.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Me is used only for its size and type. The parsed values come back in a new
            ''' HPStruct, and the current instance is left unchanged.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    ' The padding below needs this width so that PtrToStructure never reads past
                    ' the end of the allocated text.
                    Dim objSize As Integer = Marshal.SizeOf(Me)
                    ' Converts with the system ANSI code page at one byte per character and
                    ' appends a terminating zero. PtrToStructure then reads Marshal.SizeOf
                    ' bytes from this buffer, so a shorter str is first padded with spaces
                    ' to the full 1024-character width.
                    Dim ptrData As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(objSize)))
                    ' PtrToStructure reads only objSize bytes. Characters past position 1024 are
                    ' ignored, so a 1030-character input loses its last 6 characters. Characters
                    ' that have no mapping in the ANSI code page are replaced during the
                    ' conversion.
                    Dim boxedRecord As Object = Marshal.PtrToStructure(ptrData, Me.GetType())
                    ' This falls back to a default HPStruct, with all arrays Nothing, if the
                    ' marshaler returns no object.
                    Dim rtStr As HPStruct = If(boxedRecord Is Nothing, New HPStruct, DirectCast(boxedRecord, HPStruct))
                    ' The returned structure holds its own managed arrays, so the unmanaged text
                    ' can be released once PtrToStructure has copied from it.
                    Marshal.FreeHGlobal(ptrData)
                    Return rtStr
                Catch ex As Exception
                    ' The same pattern applies here: a blocking dialog first, then an
                    ' ApplicationException that carries the original message and stack trace as
                    ' text.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Chr maps byte values 0-127 to their ASCII characters. For values 128-255 it depends
            ''' on the current thread's code page, so the same bytes can produce different strings
            ''' on machines with different settings. Each concatenation builds a new string, so a
            ''' 1024-byte array creates 1024 intermediate strings.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The fallback width is measured from sHPInt and not from the incoming array.
                    ' It therefore follows whatever structure that field holds.
                    Dim intStructSize As Integer = Marshal.SizeOf(sHPInt)
                    ' A Nothing input returns a blank record rather than an empty string, made of
                    ' intStructSize copies of the single space from Space(1).
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), intStructSize)
                    Dim s As String = ""
                    For Each b As Byte In byteArray
                        s = s + Chr(b).ToString()
                    Next
                    Return s
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian at two bytes per character, without a
            ''' byte order mark. A 1024-character record therefore becomes 2048 bytes, unlike the
            ''' one byte per character used when AsString builds the text.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim encoding As New System.Text.UnicodeEncoding()
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    ' Failures are handled as in the other helpers. A dialog is shown first, then
                    ' an ApplicationException is thrown whose message embeds the original message
                    ' and stack trace.
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>W2REC13.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure


End Class
