' Converts fixed-width text records to and from the TXCAPERS structure, whose date, rate, amount
' and text fields can arrive in either of two layouts chosen by a format string. FromString first
' parses the raw text into a private marshaling structure, QDBIStruct or HPStruct, whose Char
' arrays mirror the record one byte per character. It then decodes each field into the matching
' public member with a QSSHPNET helper suited to that layout. The IMasterfileRetriever members
' only forward to FromString and AsString, and the shared sHPInt and sQDBIInt fields are
' overwritten by every parse. TXCARS is a separate record whose constructor only creates its Tag
' and ExtraData members.
Imports System.Text
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET


Partial Public Class PERPAY

    Partial Public Structure TXCAPERS
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Populates this structure based on the data in the passed string
        ''' </summary>
        ''' <param name="str">The string</param>
        ''' <param name="DataFormatString">The format of the string: "QDBI"; "HP" is considered the default</param>
        ''' <returns>The structure corresponding to the string value</returns>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXCAPERS
            ' Any exception from parsing or from a field decoder is caught below, so the caller
            ' gets a message box and then an ApplicationException; a partly filled structure is
            ' never returned.
            Try
                Dim aStructure As New TXCAPERS(Nothing) 'initialize all value types and create a return structure with an DataFormatString of QDBI or HP
                ' Trim and UCase make the match forgiving, so " qdbi " selects the QDBI layout,
                ' while "HP", an empty string, Nothing or any other value falls through to Case
                ' Else and is read as the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' The parsed raw record goes into the shared sQDBIInt field rather than a
                        ' local, so each call, from any instance, replaces what the previous call
                        ' left there. Each Char array is wrapped in a New String so the decoder
                        ' receives that field's exact fixed-width text.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' QDBI dates and rates use the HP unsigned-number decoders, while signed
                        ' amounts go through QDBISignedNumToVar and are converted to Double before
                        ' assignment.
                        aStructure.TxcapersEffDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New System.String(sQDBIInt.TxcapersEffDate))
                        aStructure.TxcapersAuditDate = QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(New System.String(sQDBIInt.TxcapersAuditDate))
                        aStructure.TxcapersAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sQDBIInt.TxcapersAuditId))
                        aStructure.TxcapersComment = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sQDBIInt.TxcapersComment))
                        ' Every rate field, in both branches, passes 6 as the second decoder
                        ' argument, so a change to how one rate is read should be made for all
                        ' rates and in both formats alike.
                        aStructure.TxcapersEeRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersEeRate), 6)
                        aStructure.TxcapersEeDeduct = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersEeDeduct), 2))
                        aStructure.TxcapersEeMinGross = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersEeMinGross), 2))
                        aStructure.TxcapersEeMinRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersEeMinRate), 6)
                        aStructure.TxcapersSurvBen = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersSurvBen), 2))
                        aStructure.TxcapersErRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersErRate), 6)
                        aStructure.TxcapersRlRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersRlRate), 6)
                        aStructure.TxcapersRlRedRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersRlRedRate), 6)
                        ' Text fields go through HPStrToVBStr in both branches; the comment and
                        ' version flag have the same width in both layouts, and only the audit ID
                        ' differs, 8 characters here against 4 in HP.
                        aStructure.TxcapersVersionFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sQDBIInt.TxcapersVersionFlag))
                        aStructure.TxcapersNewEeRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersNewEeRate), 6)
                        aStructure.TxcapersNewErRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersNewErRate), 6)
                        aStructure.TxcapersNewRlRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersNewRlRate), 6)
                        aStructure.TxcapersNewRlRedRate = QSSNETBase.QSSHPNET.HPUnsignedNumToVar(New System.String(sQDBIInt.TxcapersNewRlRedRate), 6)
                        aStructure.TxcapersNewSurvBen = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersNewSurvBen), 2))
                        aStructure.TxcapersNewEeMaxOa = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersNewEeMaxOa), 2))
                        aStructure.TxcapersNewErMaxOa = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersNewErMaxOa), 2))
                        aStructure.TxcapersNewEeMaxNoa = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersNewEeMaxNoa), 2))
                        aStructure.TxcapersNewErMaxNoa = Convert.ToDouble(QSSNETBase.QSSHPNET.QDBISignedNumToVar(New System.String(sQDBIInt.TxcapersNewErMaxNoa), 2))
                    Case Else
                        ' The HP branch mirrors the QDBI one field for field but reads binary
                        ' encodings: COMP fields through COMPToVBDate and COMPToVar, and COMP-3
                        ' amounts through COMP3ToVar.
                        sHPInt = sHPInt.FromString(str)
                        aStructure.TxcapersEffDate = QSSNETBase.QSSHPNET.COMPToVBDate(New System.String(sHPInt.TxcapersEffDate))
                        aStructure.TxcapersAuditDate = QSSNETBase.QSSHPNET.COMPToVBDate(New System.String(sHPInt.TxcapersAuditDate))
                        aStructure.TxcapersAuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sHPInt.TxcapersAuditId))
                        aStructure.TxcapersComment = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sHPInt.TxcapersComment))
                        aStructure.TxcapersEeRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersEeRate), 6)
                        ' The 4-character HP amounts are decoded with 5 and 2, while the
                        ' 6-character maximum fields below use 9 and 2; if a field's width in
                        ' HPStruct changes, its arguments here must change with it.
                        aStructure.TxcapersEeDeduct = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersEeDeduct), 5, 2)
                        aStructure.TxcapersEeMinGross = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersEeMinGross), 5, 2)
                        aStructure.TxcapersEeMinRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersEeMinRate), 6)
                        aStructure.TxcapersSurvBen = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersSurvBen), 5, 2)
                        aStructure.TxcapersErRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersErRate), 6)
                        aStructure.TxcapersRlRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersRlRate), 6)
                        aStructure.TxcapersRlRedRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersRlRedRate), 6)
                        aStructure.TxcapersVersionFlag = QSSNETBase.QSSHPNET.HPStrToVBStr(New System.String(sHPInt.TxcapersVersionFlag))
                        aStructure.TxcapersNewEeRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersNewEeRate), 6)
                        aStructure.TxcapersNewErRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersNewErRate), 6)
                        aStructure.TxcapersNewRlRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersNewRlRate), 6)
                        aStructure.TxcapersNewRlRedRate = QSSNETBase.QSSHPNET.COMPToVar(New System.String(sHPInt.TxcapersNewRlRedRate), 6)
                        aStructure.TxcapersNewSurvBen = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersNewSurvBen), 5, 2)
                        ' These four maximum amounts are the only fields decoded with 9, matching
                        ' their 6-character width in HPStruct.
                        aStructure.TxcapersNewEeMaxOa = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersNewEeMaxOa), 9, 2)
                        aStructure.TxcapersNewErMaxOa = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersNewErMaxOa), 9, 2)
                        aStructure.TxcapersNewEeMaxNoa = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersNewEeMaxNoa), 9, 2)
                        aStructure.TxcapersNewErMaxNoa = QSSNETBase.QSSHPNET.COMP3ToVar(New System.String(sHPInt.TxcapersNewErMaxNoa), 9, 2)
                End Select
                ' Only aStructure carries the result; the instance this method is called on is not
                ' modified.
                Return aStructure
            Catch ex As Exception
                ' MsgBox waits for the user before the exception propagates, and the rethrown
                ' ApplicationException carries the original message and stack trace only as text.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function

        ''' <summary>
        ''' The obj argument is not read; the text always comes from this structure's own AsString
        ''' overload for the given format.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns a new TXCAPERS from FromString, boxed as IMasterfileRetriever; the receiver is
        ''' not filled in, so callers must use the returned value.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

#Region "Friend functions and procedures"

        ''' <summary>
        ''' Field order and each SizeConst width fix the byte offset of every later field in the HP
        ''' record, so reordering or resizing one field shifts all those after it; the widths sum to
        ''' the record length used by FromString and AsString.
        ''' </summary>
        Private Structure HPStruct
            'Internal structure for storing the HP version of the record in a standard manner
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> _
           Friend TxcapersComment() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersEeDeduct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersEeMinGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersEeMinRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersRlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersRlRedRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersVersionFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersNewEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersNewErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersNewRlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersNewRlRedRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> _
           Friend TxcapersNewSurvBen() As Char
            ''' <summary>
            ''' The four maximum amounts are 6 characters wide, 2 more than the other amounts, which
            ''' is why FromString decodes them with 9 instead of 5.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
           Friend TxcapersNewEeMaxOa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
           Friend TxcapersNewErMaxOa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
           Friend TxcapersNewEeMaxNoa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> _
           Friend TxcapersNewErMaxNoa() As Char

            ''' <summary>
            ''' Marshal.SizeOf(Me) gives the record width, and Arr is declared with upper bound size
            ''' - 1, so it holds exactly one byte per marshaled character. The structure is
            ''' marshaled into an unmanaged buffer of that size and copied back into Arr before it
            ''' is turned into text.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, size)
                    Finally
                        ' The Finally block releases the unmanaged buffer even when marshaling or
                        ' copying throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Each byte becomes one character, so the result is exactly one HP record
                    ' wide, 122 characters.
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A str longer than the record keeps its extra characters in the buffer, but
            ''' PtrToStructure reads only the first record-width bytes, so the excess is ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi writes one byte per character, which matches the
                    ' one-byte-per-Char layout of this structure. A shorter str is first padded with
                    ' spaces to the full 122-character record, because PtrToStructure reads that
                    ' many bytes from the buffer.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' PtrToStructure builds a new HPStruct from the buffer; Me supplies only the
                    ' type and size, so the instance this is called on stays unchanged.
                    Dim aStructure As HPStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return aStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Maps each byte to Chr(byte), so the string has one character per byte and bytes 0 to
            ''' 127 come out as the same ASCII characters.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size of the shared sHPInt is used only to build the all-space record
                    ' returned for a Nothing array, 122 characters for this layout.
                    Dim size As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        Return New String(" "c, size)
                    Else
                        Dim s As String = ""
                        For Each z As Byte In byteArray
                            s = s & Chr(z).ToString
                        Next
                        Return s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two little-endian UTF-16 bytes per character, so its output
            ''' is twice as long as str, unlike the one byte per character used by FromString and
            ''' AsString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI Structure. Holds the exact same data as the HPStruct, but its elements are sized 
        ''' for the QDBI data layer, meaning numeric variables end up 2 characters larger (because QDBI sends the
        ''' sign and decimal as characters) and DB2 dates end up two characters larger (CCYYMMDD vs. MMDDCCYY)
        ''' </summary>
        Private Structure QDBIStruct
            'Internal structure for storing the HP version of the record in a standard string
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersEffDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersAuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersAuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=30)> Friend TxcapersComment() As Char
            ''' <summary>
            ''' Rates widen from 4 characters in HPStruct to 6 here and ordinary amounts from 4 to
            ''' 8, so the two layouts cannot be swapped and FromString must be told which one the
            ''' text uses.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersEeDeduct() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersEeMinGross() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersEeMinRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersSurvBen() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersRlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersRlRedRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TxcapersVersionFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersNewEeRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersNewErRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersNewRlRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend TxcapersNewRlRedRate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TxcapersNewSurvBen() As Char
            ''' <summary>
            ''' The maximum amounts are 12 characters here, double their HP width, and like the
            ''' other QDBI amounts they are decoded with QDBISignedNumToVar and 2.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcapersNewEeMaxOa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcapersNewErMaxOa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcapersNewEeMaxNoa() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend TxcapersNewErMaxNoa() As Char

            ''' <summary>
            ''' Works as HPStruct.AsString does, but the widths above sum to 192, so the result is a
            ''' 192-character QDBI record.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim Arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr
                    ptr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, Arr, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    Return ByteArrayToString(Arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Text shorter than 192 characters is right-padded with spaces before marshaling, so
            ''' PtrToStructure has a full record to read; Nothing is passed on unpadded.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    ' A fresh QDBIStruct is returned, and TXCAPERS.FromString stores it into the
                    ' shared sQDBIInt before decoding the fields.
                    Dim aStructure As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return aStructure
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The all-space string returned for a Nothing array is sized from the shared
                    ' sQDBIInt, giving 192 spaces for this layout.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(" "c, size)
                    Else
                        Dim s As String = ""
                        For Each z As Byte In byteArray
                            s = s & Chr(z).ToString
                        Next
                        Return s
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' As in HPStruct, this returns two UTF-16 bytes per character rather than the one byte
            ''' per character of the record layout.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXCAPERS.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    Partial Public Structure TXCARS
        Implements IMasterfileRetriever
        ''' <summary>
        ''' Tag and ExtraData are reference fields, left Nothing by the default structure
        ''' constructor; only New(dummy) creates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public TxcarsEffDate As Date
        Public TxcarsAuditDate As Date
        Public TxcarsAuditId As String
        Public TxcarsComment As String
        Public TxcarsPersPayroll As Integer
        Public TxcarsPersReporting As Integer
        Public TxcarsStrsPayroll As Integer
        Public TxcarsStrsReporting As Integer
        ''' <summary>
        ''' These shared structures belong to the type rather than to any value, so every TXCARS
        ''' instance sees the same two.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The dummy argument is never read; calling this constructor with any value, including
        ''' Nothing, creates Tag and ExtraData, while the dates, strings, Integer fields and IsDirty
        ''' keep their defaults.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub

    End Structure

End Class
