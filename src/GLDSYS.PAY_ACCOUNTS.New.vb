' Holds a record's values as ordinary .NET fields and reports how many bytes a stored record takes
' in the HP or QDBI layout. The two shared layout instances are read only by GetSize, which passes
' them to Marshal.SizeOf. The constructor with an unused argument creates Tag and ExtraData, which
' a default-constructed value leaves as Nothing.
Option Strict Off
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class GLDSYS
    Partial Public Structure PAY_ACCOUNTS
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Tag and ExtraData start as Nothing unless the one-argument constructor runs.
        ''' </summary>
        Dim Tag As Object
        Dim ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        Dim IsDirty As Boolean
        Dim WrNo As String
        Dim Acctclass As String
        Dim Amount As Double
        Dim LiabFlag As String
        Dim DiNo As String
        Dim DatePaid As Date
        Dim PostingCtl As String
        Dim Active As String
        Dim Filler As String
        Dim ActualDatePaid As Date
        Dim YrNo As String
        Dim PositNo As String
        Dim PositPppSeq As String
        Dim PositPpaSeq As String
        Dim DateUsed As Date
        Dim AuditId As String
        Dim AuditTime As Integer

        ''' <summary>
        ''' Default instances whose character arrays are Nothing. Marshal.SizeOf takes its width
        ''' from the declared ByValArray sizes, not from array contents.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()
        ''' <summary>
        ''' The dummy argument is never read; every field other than Tag and ExtraData keeps its
        ''' default value.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)()
        End Sub
        ''' <summary>
        ''' Record size in bytes for the chosen storage format. The name is trimmed and
        ''' upper-cased first, so "qdbi" also selects the QDBI layout; any other value, Nothing
        ''' included, gives the HP size.
        ''' </summary>
        Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' Example: " qdbi " matches and returns the QDBI width of 153 one-byte characters,
            ' while "HP" or an empty string falls through to the HP width of 116.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(Of QDBIStruct)(sQDBIInt)
                Catch excep As Exception
                    ' A failure is shown to the user, then rethrown as an ApplicationException
                    ' carrying only the text of the error.
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(Of HPStruct)(sHPInt)
                Catch excep As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PAY_ACCOUNTS.  message>" & excep.Message.ToString & "<stacktrace>" & excep.StackTrace.ToString)
                End Try
            End If
        End Function
    End Structure
End Class
