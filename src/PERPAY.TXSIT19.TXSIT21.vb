' Converts between fixed-layout record text and .NET structures for TXSIT19 and TXSIT21, using
' interop marshalling. Inside TXSIT19, QDBIStruct.FromString copies a string into unmanaged ANSI
' memory and reads a QDBIStruct back from it, and ByteArrayToString produces such a string from
' raw bytes. TXSIT21 holds a rate table of effective date, audit details, deduction limits and
' four bracket arrays. Its GetSize picks between the marshalled sizes of shared QDBIStruct and
' HPStruct instances by format name. Every helper shows a message box and then rethrows as
' ApplicationException, so callers still see the failure.
Imports System.Reflection.MethodBase
Imports System.Runtime.InteropServices
Imports TELTANOR.Data
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "TXSIT19"

    Partial Public Structure TXSIT19 : Implements IMasterfileRetriever

#Region "Data Structures"

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' The current instance supplies only its marshalled size and its type; the result
            ''' comes entirely from the string's bytes.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim t As QDBIStruct, structSize As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' A shorter string is first padded with spaces to the marshalled size of
                    ' QDBIStruct, because the layout is read straight from this unmanaged copy.
                    Dim pMem As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(System.Runtime.InteropServices.Marshal.SizeOf(Me))))
                    ' PtrToStructure reads exactly SizeOf(QDBIStruct) bytes from the buffer, so
                    ' with a size of 40 a 50-character string contributes only its first 40
                    ' characters.
                    t = System.Runtime.InteropServices.Marshal.PtrToStructure(pMem, Me.GetType())
                    ' The buffer is released only after PtrToStructure has copied the data out,
                    ' since reading it after FreeHGlobal would touch freed memory.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pMem)
                    Return t
                Catch ex As Exception
                    ' The original message and stack trace are folded into the new exception's
                    ' text rather than kept as an inner exception.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' A Nothing array yields a string of spaces as long as the marshalled QDBIStruct, a
            ''' blank record that FromString can read.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim structSize As Int32 = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then Return New String(CChar(Space(1)), structSize)
                    Dim sb = New System.Text.StringBuilder
                    ' Each byte becomes one character through Chr, so the string has as many
                    ' characters as the array has bytes.
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes two bytes per character, so "AB" gives four bytes; this is
            ''' not the one-byte-per-character inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New System.Text.UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT19.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

#End Region

    End Structure

#End Region

#Region "TXSIT21"

    Partial Public Structure TXSIT21 : Implements IMasterfileRetriever

#Region "Data Variables"

        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Txsit21EffDate As Date
        Public Txsit21AuditDate As Date
        Public Txsit21AuditId As String
        Public Txsit21Comment As String
        Public Txsit21SupRate As Double
        Public Txsit21Exemption As Double
        Public Txsit21DeductRate As Double
        Public Txsit21DeductMin As Double
        Public Txsit21DeductMax As Double
        ''' <summary>
        ''' The constructor's ReDim with bound 9 gives these arrays ten elements, indices 0 to 9.
        ''' </summary>
        <ArraySize(9)> Public Txsit21Over() As Double
        <ArraySize(9)> Public Txsit21NotOver() As Double
        <ArraySize(9)> Public Txsit21TaxBase() As Double
        <ArraySize(9)> Public Txsit21TaxPct() As Object

#End Region

#Region "Data Structures"

        'Explicity declared copies of variables for use with API calls
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' These shared instances are only measured by Marshal.SizeOf in GetSize.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct

#End Region

        ''' <summary>
        ''' For example, " qdbi " becomes "QDBI" and returns the QDBI size, while "HP" or an empty
        ''' string returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Int32
            Const formatQDBI As String = "QDBI"
            ' The name is trimmed and upper-cased before the match; any other format string gets
            ' the HP layout size.
            If Trim(UCase(DataFormatString)) = formatQDBI Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT21.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT21.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT21.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT21.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

#Region ".Net specific"

        ''' <summary>
        ''' The string argument is ignored; a parameter is needed because a Visual Basic structure
        ''' cannot declare a parameterless Sub New. A TXSIT21 created without this constructor has
        ''' Nothing for Tag, ExtraData and all four arrays.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim Txsit21Over(9)
            ReDim Txsit21NotOver(9)
            ReDim Txsit21TaxBase(9)
            ReDim Txsit21TaxPct(9)
        End Sub

#End Region

    End Structure

#End Region

End Class

#Region "MISC"


#End Region
