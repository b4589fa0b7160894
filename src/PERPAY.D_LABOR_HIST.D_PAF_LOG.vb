' Converts fixed-width records between structures and flat strings for two record types inside
' PERPAY. For D_LABOR_HIST, the private QDBIStruct keeps each field as a fixed-length character
' array, so a whole record can pass through unmanaged memory as one block. AsString copies the
' structure into bytes and then characters, and FromString pads a string and reads it back into a
' new structure. D_PAF_LOG holds its record as ordinary public fields and reports its byte length
' for a chosen data format through GetSize, which measures shared QDBI and HP layout instances.
' Every conversion shows a failure in a message box, then rethrows it as an ApplicationException
' carrying the original message and stack trace.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared
Imports System.Runtime.InteropServices

Partial Public Class PERPAY

    Partial Public Structure D_LABOR_HIST
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

#Region "INTERNAL Structure to fix certain elements "

        ' -----------------------------------------------------------------------
        '
        '   INTERNAL STRUCTURE TO FIX CERTAIN ELEMENTS
        '
        '   Used mainly to define character arrays which are not allowed in
        '   Structures declared publically.
        '
        '   Do not change the name of this structure (QDBIStruct).
        '
        ' -----------------------------------------------------------------------
        Private Structure QDBIStruct
            ''' <summary>
            ''' Each SizeConst fixes how many characters the field takes in the flat record, and the
            ''' declaration order is the order of those characters in the string. The eleven widths
            ''' add up to 130.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend PlhDiSsn() As Char '  Range: 001
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend PlhSsn() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PlhYrNo() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend PlhPayType() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=50)> Friend PlhAcctclass() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PlhHours() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PlhDays() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PlhGross() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PlhAuditDate() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PlhAuditTime() As Char
            <System.Runtime.InteropServices.MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend PlhAuditId() As Char

            Friend Function AsString() As String
                Try
                    ' The marshaled size, not the managed layout, sets both the byte array and the
                    ' unmanaged block, so each holds exactly one flat record.
                    Dim tSize As Integer = Marshal.SizeOf(Me)
                    Dim bytArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim pBuffer As IntPtr = Marshal.AllocHGlobal(tSize)
                    Try
                        ' StructureToPtr writes each character array at its fixed offset, and Copy
                        ' then moves the whole block into the managed byte array.
                        Marshal.StructureToPtr(Me, pBuffer, True)
                        Marshal.Copy(pBuffer, bytArray, 0, tSize)
                    Finally
                        ' Freeing in Finally releases the unmanaged block even when the copy
                        ' throws.
                        Marshal.FreeHGlobal(pBuffer)
                    End Try

                    ' The result has one character per marshaled byte, so its length equals the
                    ' structure's unmanaged size.
                    Return ByteArrayToString(bytArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' A shorter input string is first padded with spaces to a full record, because the
            ''' structure is read straight from the converted buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim size As Integer = Marshal.SizeOf(Me)
                    ' Padding to the marshaled size keeps the read from running past the end of
                    ' the ANSI block. A longer string is not cut, and only its leading characters
                    ' are read. For example, "ABC" is padded with spaces, so PlhDiSsn gets "ABC"
                    ' and every later field is blank. A Nothing input is passed through unpadded.
                    Dim pBuffer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))

                    Dim m As Object = Marshal.PtrToStructure(pBuffer, Me.GetType)
                    Dim m2 As QDBIStruct
                    ' If the read yields no object, a default structure with unset array fields is
                    ' returned instead of failing on the cast.
                    If m Is Nothing Then
                        m2 = New QDBIStruct
                    Else
                        m2 = DirectCast(m, QDBIStruct)
                    End If
                    Dim retval As QDBIStruct = m2

                    ' The block can be freed here because PtrToStructure has already copied its
                    ' contents into the managed structure being returned.
                    Marshal.FreeHGlobal(pBuffer)
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retval As String

                    ' The record size is used only to shape the result for a Nothing input.
                    Dim size As Integer = Marshal.SizeOf(D_LABOR_HIST.sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A Nothing array gives a string of spaces one record long, the same shape
                        ' as a blank record.
                        retval = New String(CChar(Space(1)), size)
                        Return retval
                    End If

                    Dim stbRet As New Text.StringBuilder

                    For Each byt As Byte In byteArray
                        ' Chr maps each byte through the current ANSI code page, so the output has
                        ' one character per byte, and bytes below 128 come back as the same ASCII
                        ' characters.
                        stbRet.Append(Chr(CInt(byt)))
                    Next byt

                    retval = stbRet.ToString()
                    Return retval
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two little-endian bytes per character, so "AB" gives
                    ' four bytes: 65, 0, 66, 0. This is twice the one-byte-per-character form that
                    ' AsString produces.
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_LABOR_HIST.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

#End Region

    End Structure

    Partial Public Structure D_PAF_LOG
        Implements IMasterfileRetriever

        'Public fields are automatically placed in the right order for QDDF/QDBI format
        'if upperMostType = .QDBI  
        'Public fields are automatically placed in the right order for MPE format
        'if upperMostType = .Mpe64  
        'Public fields needs to be careful with MPE due to Boundary Alignment.  If you set Alignment to 8 or 16 then
        'the alignment should work correctly; otherwise you may need to order your fields in the rigth order.

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String ' Range: 001
        Public DiSsn As String
        Public Filler As Integer
        Public Ssn As Integer
        Public PafCode As String
        Public Position As Integer
        Public EffectiveDate As Date
        Public BoardDate As Date
        Public BaPrintFlag As String
        Public AfPrintFlag As String
        Public Source As String
        ''' <summary>
        ''' ArraySize(11) pairs with the constructor's New String(11), which in Visual Basic gives
        ''' 12 elements, indices 0 through 11.
        ''' </summary>
        <ArraySize(11)> Public FieldValue() As String
        Public RefNo As String
        Public AuditId As String
        Public AuditDate As Date
        Public AuditTime As Integer

        ''' <summary>
        ''' These shared instances are never changed; GetSize passes them to Marshal.SizeOf to
        ''' measure the unmanaged record length of each format.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so the unused dummy
        ''' argument is how callers get Tag, ExtraData and FieldValue created. A value made with New
        ''' D_PAF_LOG leaves all three as Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            FieldValue = New String(11) {}
        End Sub


#Region "Record Level Methods" ' ************************************************************************************** 

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" also selects the QDBI layout;
        ''' any other value, including an empty string or Nothing, returns the MPE size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim intSize As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on the boxed shared instance gives the byte length of the
                    ' QDBI layout.
                    intSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAF_LOG.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PAF_LOG.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Every name other than QDBI is measured against the HP layout instance.
                    intSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAF_LOG.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PAF_LOG.  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' Each branch either sets intSize or leaves by exception, so the default of zero is
            ' never returned.
            Return intSize
        End Function

#End Region ' **************************************************************************************

    End Structure

End Class
