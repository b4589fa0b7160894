' Declares two record structures inside the partial class STRSYS, each implementing
' IMasterfileRetriever. SITE's nested QDBIStruct holds byte/string conversion helpers. STOCK is a
' flat set of public inventory fields and keeps one shared HPStruct and one shared QDBIStruct
' instance, whose marshaled byte sizes GetSize returns by data format name. Every method reports a
' failure twice, first in a message box and then by throwing an ApplicationException that repeats
' the message and stack trace, so callers get the exception only after the box is dismissed.
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS


#Region "SITE"

    Partial Public Structure SITE
        Implements IMasterfileRetriever

#Region "AR05HP-STRSYS--FILE-DECLARATION--*QDB-I*"

        Partial Private Structure QDBIStruct

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Converts a Byte Array to String.
            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' The size is measured before the null check, so a failure measuring the QDBI
                    ' instance lands in the Catch even when byteArray is supplied.
                    Dim size As Integer = Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        ' A missing array yields a blank string as long as the QDBI layout's
                        ' marshaled size; if that layout were 40 bytes, the result would be 40
                        ' spaces.
                        Return New String(CChar(Space(1)), size)
                    Else
                        Dim sb As New StringBuilder()
                        ' Each byte becomes one character, so an empty array yields an empty
                        ' string rather than the blank-padded one. Chr maps values 0 to 127
                        ' directly and values above 127 through the current code page.
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch ex As Exception
                    ' The thrown exception carries only the text of the original, not the original
                    ' as an inner exception, so callers cannot see its type.
                    MsgBox("Error in ByteArrayToString.  " & _
                           "Class>STRSYS and structure>SITE.  " & _
                           "message>" & ex.Message.ToString() & "<" & _
                           "stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                           "Class>STRSYS and structure>SITE.  " & _
                           "message>" & ex.Message.ToString() & "<" & _
                           "stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function
            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' END -- Converts a Byte Array to String.
            '''''''''''''''''''''''''''''''''''''''''''''''''''''


            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            ' Converts a String to a byte Array. 
            '''''''''''''''''''''''''''''''''''''''''''''''''''''
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding here is UTF-16 little-endian with no byte-order mark, so n
                    ' characters give 2n bytes; "AB" gives 65, 0, 66, 0. A Nothing argument raises
                    ' ArgumentNullException, which the Catch rethrows as ApplicationException.
                    Return ((New UnicodeEncoding()).GetBytes(str))
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  " & _
                           "Class>STRSYS and structure>SITE.  " & _
                           "message>" & ex.Message.ToString() & "<" & _
                           "stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                           "Class>STRSYS and structure>SITE.  " & _
                           "message>" & ex.Message.ToString() & "<" & _
                           "stacktrace>" & ex.StackTrace.ToString())
                End Try

            End Function
            '*********************************************************************************************
            ' End of the conversion utility.
            '*********************************************************************************************

        End Structure
#End Region

    End Structure
#End Region

#Region "STOCK"
    Partial Public Structure STOCK
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Tag, ExtraData and IsDirty are general-purpose slots beside the stock fields. ExtraData
        ''' is created only by the String constructor and stays Nothing in a default STOCK value.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public No As String
        Public Dist As String
        Public Whouse As String
        Public Year As String
        Public SkDiNo As String
        Public SkWhNo As String
        Public SkNo As String
        Public DistNo As String
        Public ScNo As String
        Public WlNo As String
        ''' <summary>
        ''' ArraySize records the upper bound the record layout expects, but the declaration itself
        ''' allocates nothing; the constructor's ReDim does.
        ''' </summary>
        <ArraySize(9)> _
        Public AddWlNo() As String
        Public Desc As String
        Public DescShort As String
        Public UnitIssue As String
        Public UnitOrder As String
        Public RatioUoo As Double
        Public RatioUoi As Double
        Public CatFlag As String
        Public Status As String
        Public ReOrder As Double
        Public MaxOnhand As Double
        Public LowIssue As Double
        Public HighIssue As Double
        Public MaxIssue As Double
        Public MaxIbissue As Double
        Public MaxOborder As Double
        Public InitInventory As Double
        Public InitValue As Double
        Public InitAup As Double
        Public Adjustments As Double
        Public Credits As Double
        Public Orders As Double
        Public ReceiptsUoo As Double
        Public ReceiptsUoi As Double
        Public Damaged As Double
        Public OnOrder As Double
        Public OnBorder As Double
        Public Issued As Double
        Public IssuedBissue As Double
        Public AddWhSurcharge As String
        Public AddScSurcharge As String
        Public AddSkSurcharge As String
        Public SurchgPer As Double
        Public RestockFee As Double
        Public RestockFeeInd As String
        Public CalcCup As String
        Public ScAcct As String
        Public AvgUnitPrice As Double
        Public ChgUnitPrice As Double
        Public LastOrderDate As Date
        Public LastOrderPrice As Double
        Public LastRecDate As Date
        Public LastRecPrice As Double
        Public LastPoNo As String
        Public LastVendor As String
        Public EndInventory As Double
        Public EndValue As Double
        Public EncIssues As Double
        Public EncBissues As Double
        Public Cancelled As Double
        Public DateAdded As Date
        Public DateChged As Date
        Public OprIdAdd As String
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public DateUsed As Date
        Public OprIdUse As String
        Public LastTransType As String
        Public LastTransNo As String
        <ArraySize(4)> _
        Public PriorFyNetIssues() As Double
        Public Rfu As String

        ''' <summary>
        ''' Within this structure these instances are only passed to Marshal.SizeOf, so they
        ''' describe layout sizes and hold no record data.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A Visual Basic structure cannot declare a parameterless instance constructor, so this
        ''' one takes an argument it never reads. Calling it is what allocates Tag, the dictionary
        ''' and both arrays, which stay Nothing in a STOCK made by New STOCK() or a plain Dim.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            ' ReDim takes an upper bound, so AddWlNo gets indexes 0 to 9 (10 elements) and
            ' PriorFyNetIssues gets 0 to 4 (5 elements).
            ReDim AddWlNo(9)
            ReDim PriorFyNetIssues(4)
        End Sub

#Region "AR05HP-STRSYS--FILE-DECLARATION--SAME"
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' After trimming and upper-casing, only "QDBI" selects the QDBI layout. Every other
            ' value, including Nothing, returns the HP size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf returns the unmanaged size given by the structure's
                    ' marshaling layout, not its managed size, and throws when the type has no
                    ' marshalable layout.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  " & _
                      "Class>STRSYS and structure>STOCK.  " & _
                      "message>" & ex.Message.ToString() & "<" & _
                      "stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                      "Class>STRSYS and structure>STOCK.  " & _
                      "message>" & ex.Message.ToString() & "<" & _
                      "stacktrace>" & ex.StackTrace.ToString())
                End Try
            Else
                Try
                    ' This branch labels its errors GetSizeMPE and the QDBI branch uses
                    ' GetSizeQDBI, so the message text shows which layout failed to measure.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  " & _
                      "Class>STRSYS and structure>STOCK.  " & _
                      "message>" & ex.Message.ToString() & "<" & _
                      "stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                      "Class>STRSYS and structure>STOCK.  " & _
                      "message>" & ex.Message.ToString() & "<" & _
                      "stacktrace>" & ex.StackTrace.ToString())
                End Try
            End If
        End Function
#End Region

    End Structure
#End Region

End Class
