' Converts fixed-width record text into native marshaled structures and reports the byte size of
' each record layout, for two masterfile record types. The nested QDBIStruct's FromString pads the
' input to the structure's marshaled size, copies it into unmanaged ANSI memory and reads it back
' as a structure. TXSIT45 holds a tax-table record as public fields, and its constructor allocates
' five arrays of 30 slots each. GetSize picks the QDBI or HP layout size from a format string.
' Every conversion and size helper shows a message box and then throws an ApplicationException
' carrying the same text.
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Imports System.Text


Partial Public Class PERPAY

#Region " Masterfile_Interfaces "

#Region " Masterfile >TXSIT41 "


    Partial Public Structure TXSIT41
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Get the QDBIStruct object from the QDBI generated compressed string
            ''' </summary>
            ''' <param name="str">string to be formed into the structure</param>
            ''' <returns>QDBIStruct - native structure</returns>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    ' The unmanaged size of this structure is the minimum string length, so the
                    ' structure is never read past the end of the allocated buffer.
                    Dim stringsize As Integer = Marshal.SizeOf(Me)
                    ' PadRight only lengthens the string, so longer input is copied whole and not
                    ' cut. A Nothing string is passed on without padding.
                    Dim strptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(stringsize)))
                    Dim tempObject As Object
                    tempObject = Marshal.PtrToStructure(strptr, Me.GetType)
                    ' If the marshaler returns Nothing, a default QDBIStruct is returned instead.
                    Dim tempStructure As QDBIStruct = If(tempObject Is Nothing, New QDBIStruct, DirectCast(tempObject, QDBIStruct))
                    ' The unmanaged copy is only needed while the structure is being read, so it
                    ' is freed before returning.
                    Marshal.FreeHGlobal(strptr)
                    Return tempStructure

                Catch ex As Exception
                    ' The message is shown to the user, and the same text is thrown so the caller
                    ' still sees the failure.
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'FromString

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The QDBI layout size is only used when the input is Nothing. The result is
                    ' then a string of that many spaces.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), size)
                    End If
                    Dim returnStringBuilder As New StringBuilder
                    ' Each byte becomes one character, so the output has the same length as the
                    ' input. Chr maps byte values above 127 through the system ANSI code page.
                    For Each Lbyte As Byte In byteArray
                        returnStringBuilder.Append(Chr(Lbyte))
                    Next
                    Return returnStringBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'ByteArrayToString

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian at two bytes per character. For
                    ' example, "AB" yields four bytes.
                    Dim enc As New UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXSIT41.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function 'StringToByteArray
        End Structure 'QDBIStruct

    End Structure 'TXSIT41

#End Region

#Region " Masterfile >TXSIT45 "


    Partial Public Structure TXSIT45
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are caller-owned bookkeeping. Only the constructor gives Tag
        ''' and ExtraData values; a default instance leaves them Nothing.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean

        Public Txsit45EffDate As Date
        Public Txsit45AuditDate As Date
        Public Txsit45AuditId As String
        Public Txsit45Comment As String
        Public Txsit45SupRate As Double
        Public Txsit45WhSingle As Double
        Public Txsit45WhMarried As Double
        ''' <summary>
        ''' The five ArraySize(29) arrays are parallel per-row tables, indexed 0 to 29.
        ''' </summary>
        <ArraySize(29)> Public Txsit45MStat() As String
        <ArraySize(29)> Public Txsit45Over() As Double
        <ArraySize(29)> Public Txsit45NotOver() As Double
        <ArraySize(29)> Public Txsit45TaxBase() As Double
        <ArraySize(29)> Public Txsit45TaxPct() As Double
        Public Txsit4505SegValid As String
        Public Txsit4505SWh As Double
        Public Txsit4505MWh As Double
        Public Txsit4505SWhBase As Double
        Public Txsit4505MWhBase As Double
        Public Txsit4505SCrWageBase As Double
        Public Txsit4505MCrWageBase As Double
        Public Txsit4505SBaseTax As Object
        Public Txsit4505MBaseTax As Object
        Public Txsit4505SCrFactor As Object
        Public Txsit4505MCrFactor As Object
        Public Txsit4505Rfu As String

        ''' <summary>
        ''' These shared default instances exist only so that Marshal.SizeOf can measure each
        ''' layout.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Allocate data for Txsit45MStat, Txsit45Over, Txsit45NotOver, Txsit45TaxBase, Txsit45TaxPct
        ''' </summary>
        Public Sub New(ByVal dummy As String)

            ' The string argument is never read. Callers must use this constructor, because a
            ' default instance leaves every array Nothing.
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 29 sets the upper bound, which gives 30 elements, matching ArraySize(29).
            ReDim Txsit45MStat(29)
            ReDim Txsit45Over(29)
            ReDim Txsit45NotOver(29)
            ReDim Txsit45TaxBase(29)
            ReDim Txsit45TaxPct(29)

        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            Dim sz As Integer
            ' The match ignores case and surrounding spaces, so " qdbi " selects the QDBI layout.
            ' Any other value, including an empty string, falls through to the HP layout.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    sz = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    sz = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSIT45.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
            ' The result is the marshaled byte size, not a character count.
            Return sz
        End Function
    End Structure 'TXSIT45

#End Region

#End Region 'Masterfile_Interfaces

End Class
