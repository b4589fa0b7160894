' Converts a SYSTEM record, SySystem followed by SyAccess, to and from an 18-character text image
' in which the two fields start at offsets 0 and 16. Public AsString writes both public fields
' into the Shared HPStruct sHPInt, using spaces when a field is Nothing. HPStruct.AsString then
' marshals the buffer and turns each byte into a character. Public FromString marshals incoming
' text into sHPInt and copies both arrays into a new SYSTEM. sHPInt and sQDBIInt are shared by
' every instance and call, GetSize measures them, and the "QDBI" format name is refused both ways.
Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Partial Public Class MENU
    ''' <summary>
    ''' VB names are case-insensitive, so inside this structure the name System refers to SYSTEM
    ''' itself. Framework types are therefore reached through Global.System, as the attributes and
    ''' the StringBuilder references do.
    ''' </summary>
    Public Structure SYSTEM : Implements TELTANORNetBase.IMasterfileRetriever
                                                                        'List all data datacoms
        Public Tag As Object
        ''' <summary>
        ''' Tag, ExtraData and IsDirty never reach the record. A value from FromString gets a new
        ''' Object, an empty dictionary and IsDirty False.
        ''' </summary>
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        ' **Key Data Passed by caller**
        Public SySystem As String '            KEY PIC X(16)
        ' **Key Data Passed by caller**
        Public SyAccess As String '            KEY PIC X(2)

        ''' <summary>
        ''' The struct marshals sequentially as ANSI text with no padding: SySystem takes bytes 0 to
        ''' 15 and SyAccess bytes 16 and 17, so Marshal.SizeOf is 18.
        ''' </summary>
        Private Structure HPStruct
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=16)>
            Friend SySystem() As Char

            ''' <summary>
            ''' Changing this width changes GetSize and the record length. The PadRight and
            ''' VBStrToHPStr counts for SyAccess in public AsString must follow it.
            ''' </summary>
            <Global.System.Runtime.InteropServices.MarshalAs(Global.System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)>
            Friend SyAccess() As Char

            ''' <summary>
            ''' Returns exactly 18 characters. It marshals into a temporary block, copies the bytes
            ''' into an array, frees the block in the Finally and converts each byte with Chr.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        ' Both arrays are written in declaration order, one ANSI byte per
                        ' character.
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    ' The failure is shown in a message box and then thrown as a new
                    ' ApplicationException with the same text. The original exception object is
                    ' not kept.
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Me supplies only type and size. Padding to 18 means "SALES" alone yields SySystem
            ''' "SALES" plus 11 spaces and a blank SyAccess. Bytes after the 18th are ignored.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As SYSTEM.HPStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SYSTEM.HPStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SYSTEM.HPStruct)
                    ' The bytes were copied into new managed arrays by PtrToStructure, so freeing
                    ' the block here leaves retVal complete.
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            ''' <summary>
            ''' Chr maps each byte to a single character, with values of 128 and above following the
            ''' current code page. A Nothing array gives 18 spaces, the shared HPStruct's marshaled
            ''' size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' Contains no record fields. GetSize("QDBI") returns its marshaled size, set by the single
        ''' String field.
        ''' </summary>
        Private Structure QDBIStruct
            Private Dummy As String                                 'structures must have an element,  Marshal will not demarshal structures that have no elements

            Friend Function AsString() As String
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim arr(Marshal.SizeOf(Me) - 1) As Byte
                    Dim i As IntPtr = Marshal.AllocHGlobal(iLen)
                    Try
                        Marshal.StructureToPtr(Me, i, True)
                        Marshal.Copy(i, arr, 0, iLen)
                    Finally
                        Marshal.FreeHGlobal(i)
                    End Try
                    Return ByteArrayToString(arr)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Friend Function FromString(ByVal str As String) As SYSTEM.QDBIStruct
                Try

                    Dim iLen As Integer = Marshal.SizeOf(Me)
                    Dim i As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(iLen)))
                    Dim retVal As SYSTEM.QDBIStruct = CType(Marshal.PtrToStructure(i, Me.GetType), SYSTEM.QDBIStruct)
                    Marshal.FreeHGlobal(i)
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function


            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    Dim retVal As String
                    Dim iLen As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        retVal = New String(CChar(Space(1)), iLen)
                    Else
                        Dim d As New Global.System.Text.StringBuilder

                        For Each b As Byte In byteArray
                            d.Append(Chr(b))
                        Next
                        retVal = d.ToString

                    End If
                    Return retVal
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Dim enc As New Global.System.Text.UnicodeEncoding
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                End Try
            End Function

        End Structure
        ''' <summary>
        ''' The HPStruct buffer used by every SYSTEM instance and call. AsString rewrites both
        ''' arrays before marshaling, so nothing from a previous record remains.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' A Structure may not declare a parameterless Sub New, so the unused argument lets this
        ''' initializer exist. FromString passes Nothing; a SYSTEM created otherwise has Tag and
        ''' ExtraData as Nothing.
        ''' </summary>
        Public Sub New(dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)

        End Sub
        ''' <summary>
        ''' Match on "QDBI" after Trim and UCase, so "qdbi" or " QDBI" match too. Anything else
        ''' returns the 18-char HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The non-QDBI branch returns 18, the same as the length of any string AsString
            ' produces, because each character marshals to one byte.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If

        End Function
        ''' <summary>
        ''' Packs both fields into an 18-character record. The QDBI Throw comes before the Try, so
        ''' it reaches the caller unwrapped and without a message box.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")
                Case Else
                    Try

                        ' With on the Shared field modifies sHPInt itself, so both assignments
                        ' below remain for sHPInt.AsString.
                        With sHPInt
                            'DECLARE SYSTEM CHARACTER 16.
                            If Me.SySystem IsNot Nothing Then
                                ' Example: "PAYROLL" pads to 16 characters at offsets 0 to 15. A
                                ' longer name is not shortened by PadRight and reaches
                                ' VBStrToHPStr with the count 16.
                                .SySystem = VBStrToHPStr(Me.SySystem.PadRight(16), 16)
                            Else
                                .SySystem = VBStrToHPStr(Space(16), 16)
                            End If
                            'DECLARE ACCESS CHARACTER 02.
                            If Me.SyAccess IsNot Nothing Then
                                ' SyAccess fills offsets 16 and 17; Nothing becomes two spaces.
                                .SyAccess = VBStrToHPStr(Me.SyAccess.PadRight(2), 2)
                            Else
                                .SyAccess = VBStrToHPStr(Space(2), 2)
                            End If
                            ' A failure in sHPInt.AsString has already shown a message box, so the
                            ' Catch below shows a second one that embeds the first message.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString())
                        Throw New ApplicationException("Error in public AsString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

        ''' <summary>
        ''' Decodes record text into a new SYSTEM and reads none of this instance's fields. The QDBI
        ''' Throw is inside the Try, so it is caught, shown and rethrown wrapped.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As MENU.SYSTEM
            Try
                Dim retVal As New MENU.SYSTEM(Nothing)

                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        Throw New ApplicationException("This Data format " & DataFormatString & " is not yet supported")

                    Case Else
                        ' The shared buffer holds this decoded record until the next conversion
                        ' call.
                        sHPInt = sHPInt.FromString(str)
                        retVal.SySystem = HPStrToVBStr(New String(sHPInt.SySystem))
                        ' New String rebuilds the two stored characters, trailing spaces included,
                        ' before HPStrToVBStr converts them.
                        retVal.SyAccess = HPStrToVBStr(New String(sHPInt.SyAccess))
                End Select
                Return retVal
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>" & GetType(MENU).Name & " and structure>" & GetType(SYSTEM).Name & ".  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' The record comes from this instance; obj is not read.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As LorroZo.TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' The new SYSTEM is boxed into the interface type, separate from this instance.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As LorroZo.TELTANORNetBase.IMasterfileRetriever Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure

End Class
