' Converts a stock record layout to and from a flat string by marshaling it through unmanaged
' memory, and reports how large that layout is for a given data format. QDBIStruct, nested in
' STOCK_DESC, copies its own marshaled bytes into a string and rebuilds itself from a string.
' STOCK_EXT holds the record's fields, and its shared instances are measured by GetSize. Every
' method shows a message box on failure, then throws an ApplicationException carrying the message
' and stack trace text.
Option Explicit On
Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices
Partial Public Class STRSYS


    Partial Public Structure STOCK_DESC
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Copies the structure into an unmanaged block of exactly its marshaled size, reads
            ''' those bytes back, and turns each byte into one character. A 10-byte layout therefore
            ''' always yields a 10-character string.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim structsize As Integer = Marshal.SizeOf(Me)
                    Dim bytes(Marshal.SizeOf(Me) - 1) As Byte

                    Dim structPointer As IntPtr = Marshal.AllocHGlobal(structsize)

                    Try
                        Marshal.StructureToPtr(Me, structPointer, True)
                        Marshal.Copy(structPointer, bytes, 0, structsize)
                    Finally
                        ' Sits in the Finally block so the unmanaged block is released even when
                        ' marshaling or copying fails.
                        Marshal.FreeHGlobal(structPointer)
                    End Try

                    AsString = ByteArrayToString(bytes)
                Catch ex As Exception
                    ' The original exception is not attached as the inner exception; only its
                    ' message and stack trace text carry over.
                    MsgBox("Error in Internal AsString." & _
                              "  Class>STRSYS and structure>STOCK_DESC." & _
                              "  message>" & ex.Message.ToString & _
                              "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString." & _
                                                "  Class>STRSYS and structure>STOCK_DESC." & _
                                                "  message>" & ex.Message.ToString & _
                                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Pads the input with spaces up to the marshaled size, so the buffer holds at least as
            ''' many bytes as the layout reads. For a 10-byte layout, "ABC" becomes "ABC" plus seven
            ''' spaces. Longer input is not cut, and the layout is read from the start of the
            ''' buffer.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structsize As Int32 = Marshal.SizeOf(Me)
                    ' StringToHGlobalAnsi encodes the text with the system ANSI code page, one
                    ' byte per character for single-byte code pages.
                    Dim structPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))

                    FromString = CType(Marshal.PtrToStructure(structPointer, Me.GetType), QDBIStruct)

                    ' The buffer is freed only after PtrToStructure has produced a managed copy of
                    ' the structure.
                    Marshal.FreeHGlobal(structPointer)
                Catch ex As Exception
                    MsgBox("Error in Internal FromString." & _
                           "  Class>STRSYS and structure>STOCK_DESC." & _
                           "  message>" & ex.Message.ToString & _
                           "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString." & _
                                                  "  Class>STRSYS and structure>STOCK_DESC." & _
                                                  "  message>" & ex.Message.ToString & _
                                                  "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' A null array gives a string of spaces as long as the QDBI layout. Otherwise each
            ''' byte becomes one character through Chr, so an empty array gives an empty string.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim stringSize As Int32 = Marshal.SizeOf(STOCK_DESC.sQDBIInt)
                    If (byteArray Is Nothing) Then
                        Return (New String(CChar(Space(1)), stringSize))
                    Else
                        Dim bi As New Text.StringBuilder()
                        Dim bv As Byte
                        For Each bv In byteArray
                            bi.Append(Chr(bv))
                        Next
                        Return bi.ToString
                    End If

                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString." & _
                          "  Class>STRSYS and structure>STOCK_DESC." & _
                          "  message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString." & _
                                                "  Class>STRSYS and structure>STOCK_DESC." & _
                                                "  message>" & ex.Message.ToString & _
                                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
            ''' <summary>
            ''' Uses UTF-16, two bytes per character, so "AB" gives 4 bytes. This differs from the
            ''' one-byte-per-character mapping in ByteArrayToString.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim en As New Text.UnicodeEncoding()
                    Return en.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray." & _
                                 "  Class>STRSYS and structure>STOCK_DESC." & _
                                 "  message>" & ex.Message.ToString & _
                                 "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray." & _
                                                   "  Class>STRSYS and structure>STOCK_DESC." & _
                                                   "  message>" & ex.Message.ToString & _
                                                   "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function
        End Structure
    End Structure
    Partial Public Structure STOCK_EXT
        Implements IMasterfileRetriever
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
#Region "STRUCT"
        Public DiNo As String
        Public WhNo As String
        Public YrNo As String
        Public SkNo As String
        Public SeqNo As Integer
        ''' <summary>
        ''' VBFixedArray(29) sets an upper bound of 29, which means 30 elements with indexes 0 to
        ''' 29. This matches the ReDim in the constructor.
        ''' </summary>
        <ArraySize(29)> <VBFixedArray(29)> Public AddWlNo() As String 'PIC X(8). COBOL
        Public DateChged As Date
        Public OprIdChg As String
        Public TimeStamp As Integer
        Public Rfu As String

#End Region
        ''' <summary>
        ''' Shared instances serve GetSize, which measures their marshaled size without needing a
        ''' record.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        Private Shared sQDBIInt As New QDBIStruct

        ''' <summary>
        ''' The parameter is ignored. It exists because a Visual Basic structure cannot declare its
        ''' own parameterless constructor. A STOCK_EXT created without it has Nothing in Tag,
        ''' ExtraData and AddWlNo.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ' ReDim with 29 allocates 30 elements, matching the fixed-array attribute on the
            ' field.
            ReDim AddWlNo(29)
        End Sub
        ''' <summary>
        ''' For example, " qdbi " selects the QDBI size, while "MPE" or any other name selects the
        ''' HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is trimmed and upper-cased before the comparison. Any other value returns
            ' the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf on an instance measures the unmanaged layout, which can
                    ' differ from the managed size of the structure.
                    GetSize = Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI." & _
                          "  Class>STRSYS and structure>STOCK_EXT." & _
                          "  message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI." & _
                                                "  Class>STRSYS and structure>STOCK_EXT." & _
                                                "  message>" & ex.Message.ToString & _
                                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    GetSize = Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE." & _
                          "  Class>STRSYS and structure>STOCK_EXT." & _
                          "  message>" & ex.Message.ToString & _
                          "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE." & _
                                                "  Class>STRSYS and structure>STOCK_EXT." & _
                                                "  message>" & ex.Message.ToString & _
                                                "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function


    End Structure

End Class
