Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetShared.TELTANORNetShared

Partial Public Class BDEVOL


    Partial Public Structure D_FIELD_MAP : Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct

            ''' <summary>
            ''' Copies the record's marshalled layout into unmanaged memory and returns it as text
            ''' with one character per byte, so the text length equals the layout size.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf gives the unmanaged layout size, which can differ from the
                    ' managed size of the structure.
                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)
                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, bytes, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try
                    ' Chr maps each byte to one character, so a 120-byte layout yields a
                    ' 120-character string.
                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The message is shown, then the error is rethrown as text only; the original
                    ' exception is not attached as an inner exception.
                    MsgBox("Error in Internal AsString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Builds a new record from flat text and leaves this instance unchanged. Shorter text
            ''' is first padded with spaces to the layout size, since PtrToStructure reads that many
            ''' bytes from the buffer.
            ''' </summary>
            Friend Function FromString(str As String) As QDBIStruct
                Try
                    ' Throws here, before any memory is allocated, if the structure cannot be
                    ' marshalled.
                    Marshal.SizeOf(Me)
                    ' Copies the text as ANSI with one byte per character plus a terminating null,
                    ' which mirrors the byte-per-character form that AsString produces.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(Marshal.SizeOf(Me))))
                    Dim result As QDBIStruct = CType(Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    FromString = result
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Turns marshalled bytes into text, one character per byte.
            ''' </summary>
            Private Shared Function ByteArrayToString(byteArray As Byte()) As String
                Try
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)
                    ' A missing buffer gives a blank record of spaces with the layout length
                    ' instead of an error.
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(CChar(Space(1)), size)
                        Exit Function
                    End If
                    Dim sb As New StringBuilder()
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    ByteArrayToString = sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

            ''' <summary>
            ''' Uses UTF-16, two bytes per character, so a 120-character string gives 240 bytes.
            ''' This is not the inverse of ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>BDEVOL and structure>D_FIELD_MAP.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_MDL_CONTROL : Implements TELTANORNetBase.IMasterfileRetriever

        'Structures to handle MPE public views
        'This should represent a record on the MODEL CONTROL masterfile.
        'Used as a default value for the TAG property, so maximum flexibility
        'is provided by BDEVOL class.
        Public Tag As Object
        ''' <summary>
        ''' Nothing unless the record was created through New(dummy); a default structure value
        ''' leaves this and the arrays unset.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)

        'Record definition of latest file organization.
        'This should match the file layout for MODEL CONTROL master files.
        'Increase example key length if length of any part of the key is increased.
        Public IsDirty As Boolean
        'Key
        Public DiNo As String
        Public YrNo As String
        Public Model As String
        'First alternate key
        Public DiNo2 As String
        Public YrNo2 As String
        Public ModelType As String
        'End of keys

        <ArraySize(9)> Public Desc As String()
        'Current status of MODEL prior to Season_Ending processing for division 
        Public Status11 As String
        'Current status of MODEL after Season_Ending processing for division 
        Public Status21 As String
        'Current status of MODEL prior to Season_Ending processing for division 
        Public Status12 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status22 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status13 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status23 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status14 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status24 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status15 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status25 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status16 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status26 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status17 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status27 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status18 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status28 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status19 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status29 As String
        'Current status of MODEL prior to Season_Ending processing for division
        Public Status110 As String
        'Current status of MODEL after Season_Ending processing for division
        Public Status210 As String
        'Season_Ending activity counter (each activity appears only once in file)
        <ArraySize(9)> Public Counter As Integer()
        'Name of PROCESS that created these special keys
        <ArraySize(9)> Public SourceId As String()
        'User who first entered this EVENT (pCylinder.y_create_process/pdivision)
        <ArraySize(9)> Public AuditId As String()
        'Date first entered by USER (input by USER)
        <ArraySize(9)> Public AuditDate As Date()
        'Time first entered by USER (input by USER)
        <ArraySize(9)> Public AuditTime As Integer()
        'Total Expense amount in dollars for USER input (input by USER)
        Public Expense As Double
        'Total Revenue amount in dollars for USER input (input by USER)
        Public Revenue As Double
        'Total FTE amount in dollars for USER input (input by USER)
        Public Fte As Double
        'Count of CAUSE ACTIVITIES that are still pending at the ending date
        Public AcCount As Integer
        'Model that is linked to the MODEL currently being pulled
        Public LinkedToModel As String

        ''' <summary>
        ''' Shared default instances, one per data format, are used by GetSize to measure layout
        ''' size.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing

        ''' <summary>
        ''' Structures cannot declare a parameterless constructor, so this parameter only makes the
        ''' constructor legal; its value is never read.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ' An upper bound of 9 gives ten elements, indices 0 to 9.
            Desc = New String(9) {}
            Counter = New Integer(9) {}
            SourceId = New String(9) {}
            AuditId = New String(9) {}
            AuditDate = New Date(9) {}
            AuditTime = New Integer(9) {}
        End Sub

        ''' <summary>
        ''' The name is trimmed and upper-cased first, so "qdbi" or " QDBI" also selects that
        ''' layout, and any other value, including Nothing or an empty string, gives the HP
        ''' layout size.
        ''' </summary>
        Public Shared Function GetSize(DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>BDEVOL and structure>D_MDL_CONTROL.  message>" + ex.Message.ToString() + "<stacktrace>" + ex.StackTrace.ToString())
                End Try
            End If
        End Function

    End Structure

End Class
