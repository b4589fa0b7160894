Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Text
Imports TELTANOR.NETShared.SharedStructs

Partial Public Class GLDSYS

    Partial Public Structure TRAVEL_CLAIM
        Implements TELTANORNetBase.IMasterfileRetriever

#Region "QDBI Structure"
        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Builds and returns a new QDBIStruct from str; Me is used only for its size and type
            ''' and is left unchanged. The structure's size is the length that one table record must
            ''' have.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As TRAVEL_CLAIM.QDBIStruct
                Try
                    Dim iSize As Integer = Marshal.SizeOf(Me)
                    ' The string is copied as ANSI bytes with a trailing null, and PtrToStructure
                    ' reads a fixed size from that copy whatever the string length. A shorter str
                    ' is therefore first padded with spaces up to the structure size, while
                    ' Nothing is passed on unpadded.
                    Dim pStr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iSize)))
                    Dim PRet As QDBIStruct = _
                        CType( _
                                Marshal.PtrToStructure(pStr, Me.GetType), _
                                QDBIStruct _
                              )
                    ' Freed only after PtrToStructure has copied the bytes into the new
                    ' structure's arrays. Freeing the buffer earlier would leave it reading
                    ' released memory.
                    Marshal.FreeHGlobal(pStr)
                    ' Assigning to the function name sets the return value, which the caller
                    ' receives when the Try block ends.
                    FromString = PRet
                Catch ex As Exception
                    ' MsgBox is modal, so the exception below is raised only after the user closes
                    ' the dialog. Callers then see only an ApplicationException, with the original
                    ' error kept as message text rather than as InnerException.
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Turns each byte into exactly one character, so the string length equals the byte
            ''' count. A Nothing array instead gives a blank string whose length comes from the size
            ''' of sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim iSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ' Space(1) is one blank character, repeated iSize times.
                        Return New String(CType(Space(1), Char), iSize)
                    End If

                    Dim Ans As String = ""
                    ' Chr maps bytes above 127 through the current culture's ANSI code page.
                    For Each B As Byte In byteArray
                        Ans &= Chr(B).ToString
                    Next

                    Return Ans

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' UnicodeEncoding writes UTF-16 little-endian with no byte order mark, two bytes per
            ''' character. This is not the one-byte-per-character form that ByteArrayToString
            ''' produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return (New UnicodeEncoding).GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>TRAVEL_CLAIM.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
#End Region
    End Structure

    Partial Public Structure VENDOR
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData stay Nothing in a default VENDOR value; only the New(String)
        ''' constructor allocates them.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Dist As String
        Public No As String
        Public DiNo As String
        Public Name As String
        Public Addr1 As String
        Public Addr2 As String
        Public Addr3 As String
        Public City As String
        Public State As String
        Public Zip As String
        Public Rname As String
        Public Raddr1 As String
        Public Raddr2 As String
        Public Raddr3 As String
        Public Rcity As String
        Public Rstate As String
        Public Rzip As String
        Public Ve1099Flag As String
        Public HoldPymt As String
        Public IdNo As String
        Public Ve1099Name As String
        Public Deleted As String
        Public Ve1099Preset As String
        Public Contact As String
        Public PhoneAc As String
        Public PhoneNo As String
        Public Comment As String
        Public Rating As String
        Public TermsTime As String
        Public TermsPcnt As Double
        Public AsDist As String
        Public AsName As String
        Public AsExtension As String
        ''' <summary>
        ''' ReDim UTaxRate(1) in the constructor gives two elements, indexes 0 and 1.
        ''' </summary>
        <ArraySize(1)> _
        Public UTaxRate() As Double
        Public UTOb1 As String
        Public UTSo1 As String
        Public UTOb2 As String
        Public UTSo2 As String
        Public RevCashOb As String
        Public VendorType As String
        Public Category As String
        Public FaxAc As String
        Public FaxNo As String
        Public DateUsed As DateTime
        Public AuditDate As DateTime
        Public AuditId As String
        Public AuditTime As Integer
        Public Ssn0 As String
        Public Ssn As String
        Public MsgFlag As String
        Public UtDftFlag As String
        Public ShipPct As String
        Public Rfu As String

        ''' <summary>
        ''' Shared default instances. Marshal.SizeOf on them depends only on the structure layout,
        ''' not on their field contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' The argument is never read. A Visual Basic structure cannot declare a parameterless Sub
        ''' New, so a parameter is needed for a constructor that allocates Tag, ExtraData and
        ''' UTaxRate.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim UTaxRate(1)
        End Sub

        ''' <summary>
        ''' The comparison ignores case and surrounding spaces, so " qdbi " returns the QDBI size.
        ''' Any other value returns the HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>VENDOR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>VENDOR.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If

        End Function

    End Structure

End Class
