' Turns a record held as plain .NET fields into fixed-width text in one of two layouts, a host
' layout and a QDBI layout, each a marshalled structure of Char arrays. A caller passes a layout
' name to PO_REQ_DESC.AsString, which picks one of two shared layout instances, pads each field to
' its slot width, converts it with QSSHPNET helpers, and then asks the layout to marshal itself
' into text. Each layout's AsString copies the structure into unmanaged memory and reads it back
' as one character per byte, and FromString reads a padded ANSI string back into a layout. GetSize
' returns the same marshalled width that AsString produces. The two shared instances are the only
' state here, and each AsString call overwrites the fields it sets.
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class GLDSYS


    Partial Public Structure PO_REQ_DEF_SPLIT
        Implements IMasterfileRetriever


        ''' <summary>
        ''' Host layout. The structure marshals its fields in declaration order, and each Char array
        ''' takes exactly its sizeconst characters. The record width is therefore the sum of those
        ''' sizes: 2+2+6+4+4+4+50+4+4+4 = 84. The sizeconst values decide the widths, not the
        ''' pictures in the field comments.
        ''' </summary>
        Private Structure HPStruct

            '2 X(2)  REF-DIST                         
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RefDist As Char()

            '2 X(2)  REF-YEAR                         
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=2)>
            Friend RefYear As Char()

            '2 9(6)  PR-NO                            
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend PrNo As Char()

            '2 9(2)  LINE-NO                          
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend LineNo As Char()

            '2 9(2)  ACCT-LINE                        
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AcctLine As Char()

            '2 ZZ9.99  PERCENT                        
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend Percent As Char()

            '2 X(50)  RFU                             
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=50)>
            Friend Rfu As Char()

            '2 9(4) COMP AUDIT-DATE                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditDate As Char()

            '2 9(4) COMP AUDIT-TIME                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditTime As Char()

            '2 S9(4) COMP AUDIT-ID                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AuditId As Char()

            Friend Function AsString() As String
                Try
                    ' Marshal.SizeOf measures the unmanaged width, not the managed size, so the
                    ' byte buffer and the copy length both equal the record width.
                    Dim structsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    ' The scratch block is freed by the inner Finally, so it is released even when
                    ' StructureToPtr or Copy throws.
                    Dim pointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structsize)
                    Try
                        ' Each Char array is written into its fixed slot, one byte per character,
                        ' so the block holds the record exactly as the text will show it.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(pointer, byteArray, 0, structsize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    End Try
                    ' Every byte becomes one character, so the returned string is as long as the
                    ' record width (84 here).
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    ' The handler first shows a modal dialog, so the failing call waits until the
                    ' user clicks OK. It then throws an ApplicationException that carries only the
                    ' original message and stack trace as text.
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Rebuilds a record from text. The string is converted to ANSI bytes, and the first
            ''' record-width bytes are read back as the fields. A str shorter than the record is
            ''' padded with spaces to the record width first.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try
                    Dim structsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' The string is padded to at least the record width before it is converted, so
                    ' PtrToStructure always has that many bytes to read. For example, "AB" becomes
                    ' 2 characters plus 82 spaces. A Nothing str fails at PadRight and lands in
                    ' the handler.
                    Dim pointer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(str.PadRight(structsize))
                    ' PtrToStructure reads only the record width, so characters past it are
                    ' ignored. The result is a new structure, not Me.
                    Dim test As HPStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(pointer, Me.GetType()), HPStruct)
                    ' The unmanaged block can be freed here because the returned structure already
                    ' holds its own managed copies of the characters.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    Return test
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' The width is measured on the shared host instance and is only used when the
                    ' array is Nothing.
                    Dim sizethisdata As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ' A Nothing array yields a blank string as wide as the host record (84
                        ' spaces), so callers still get full-width text.
                        Return New String(Space(1), sizethisdata)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        ' Chr maps bytes 0 to 127 straight to ASCII and bytes 128 to 255 through
                        ' the current ANSI code page. Text therefore round-trips with FromString
                        ' only under the same code page.
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding produces UTF-16 with two bytes per character, so "AB" gives
                    ' 4 bytes. That differs from the one-byte-per-character form that AsString and
                    ' FromString use.
                    Dim enc As New System.Text.UnicodeEncoding()

                    ' A Nothing str makes GetBytes throw, which ends in the handler's dialog and
                    ' ApplicationException.
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

        ''' <summary>
        ''' QDBI layout. Its widths sum to 3+4+6+4+4+8+8+8+8 = 53. RefDist, RefYear and the three
        ''' audit fields are wider than in the host layout, which is why the two branches of
        ''' PO_REQ_DESC.AsString pad to different widths.
        ''' </summary>
        Private Structure QDBIStruct

            '2 X(3)  REF-DIST                         
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=3)>
            Friend RefDist As Char()

            '2 X(4)  REF-YEAR                         
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend RefYear As Char()

            '2 9(6)  PR-NO                            
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)>
            Friend PrNo As Char()

            '2 9(2)  LINE-NO                          
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend LineNo As Char()

            '2 9(2)  ACCT-LINE                        
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)>
            Friend AcctLine As Char()

            '2 ZZZ.ZZ  PERCENT                        
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend Percent As Char()

            '2 9(8) COMP-3 AUDIT-DATE                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditDate As Char()

            '2 9(8) COMP-3 AUDIT-TIME                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditTime As Char()

            '2 S9(8) COMP-3 AUDIT-ID                      
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)>
            Friend AuditId As Char()

            Friend Function AsString() As String
                Try
                    Dim structsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim pointer As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(structsize)
                    Try
                        ' As in the host layout, the marshalled bytes follow declaration order
                        ' with one byte per character.
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, pointer, True)
                        System.Runtime.InteropServices.Marshal.Copy(pointer, byteArray, 0, structsize)
                    Finally
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    End Try
                    ' The result is one character per byte, so its length is 53, the value GetSize
                    ' returns for "QDBI".
                    Return ByteArrayToString(byteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try

            End Function

            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    Dim structsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    ' Unlike the host version, a Nothing str is passed on unpadded instead of
                    ' failing at PadRight.
                    Dim pointer As IntPtr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(structsize)))
                    Dim test As QDBIStruct = DirectCast(System.Runtime.InteropServices.Marshal.PtrToStructure(pointer, Me.GetType()), QDBIStruct)
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(pointer)
                    Return test
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try

                    ' This is the width of the shared QDBI instance, 53, used only for the blank
                    ' result below.
                    Dim sizethisdata As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        Return New String(Space(1), sizethisdata)
                    End If
                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next
                    Return sb.ToString()
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' This gives two bytes per character, like the host layout's version.
                    Dim enc As New System.Text.UnicodeEncoding()
                    Return enc.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>GLDSYS and structure>PO_REQ_DEF_SPLIT.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure PO_REQ_DESC
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever
        ''' <summary>
        ''' AsString never reads Tag, ExtraData or IsDirty, so they never reach the record text.
        ''' </summary>
        Public Tag As Object
        ''' <summary>
        ''' Only the parameterized constructor creates this dictionary. A value made with the
        ''' default structure initializer leaves it Nothing.
        ''' </summary>
        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)
        ''' <summary>
        ''' No shown code sets or clears this flag.
        ''' </summary>
        Public IsDirty As Boolean

        ' 05  REQ-ID-DESC.
        '2 X(2)  REF-DIST                         
        Public RefDist As String
        '2 X(2)  REF-YEAR                         
        Public RefYear As String
        '2 9(6)  PR-NO                            
        Public PrNo As String
        '2 9(2)  LINE-NO                          
        Public LineNo As String
        '3    X(60)  DESC OCCURS 6                     
        Public Desc As String
        '3    X(2)  SEQ OCCURS 6                     
        Public Seq As String
        '2 9(4) COMP AUDIT-DATE                      
        Public AuditDate As Date
        '2 9(4) COMP AUDIT-TIME                      
        Public AuditTime As Integer
        '2 S9(4) COMP AUDIT-ID                      
        Public AuditId As String


        ''' <summary>
        ''' One host instance is shared by every PO_REQ_DESC value. Each AsString call rewrites its
        ''' fields in place before marshalling it, and nothing here locks around that sequence.
        ''' </summary>
        Private Shared sHPInt As New HPStruct
        ''' <summary>
        ''' This shared QDBI instance is both the buffer that AsString fills and the value that
        ''' GetSize measures.
        ''' </summary>
        Private Shared sQDBIInt As New QDBIStruct
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless constructor, so this overload
        ''' takes an argument it ignores. Every field starts at its default, and then Tag and
        ''' ExtraData are created.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            ' Tag gets a plain Object only so that it is not Nothing.
            Me.Tag = New Object
            Me.ExtraData = New System.Collections.Generic.Dictionary(Of String, Object)
        End Sub

        ''' <summary>
        ''' Returns the record width for a layout name. The name is trimmed and uppercased before
        ''' it is compared with "QDBI", which selects the database layout. Any other text or Nothing
        ''' gives the host width. AsString compares the name the same way.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The name is compared after trimming and uppercasing, so " qdbi " selects the QDBI
            ' layout while "HP" or "" select the host one.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Returns 53, the sum of the QDBI slot widths.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            Else
                Try
                    ' Returns 84, the sum of the host slot widths.
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                End Try
            End If
        End Function

        ''' <summary>
        ''' Fills the shared layout chosen by the name and returns its marshalled text, so the
        ''' result is as long as GetSize gives for the same name. The Desc and Seq fields are
        ''' described as occurring six times, but each is a single string here, and one 60-character
        ''' and one 2-character slot are written.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Select Case Trim(UCase(DataFormatString))
                Case "QDBI"
                    Try
                        ' With on a shared field edits that field itself, not a copy, which is why
                        ' the Return below sees the new values.
                        With sQDBIInt
                            If Not (Me.RefDist Is Nothing) Then
                                ' RefDist is padded to 3 before InflateString is given width 3 and
                                ' "0", so "7" arrives as "7" plus two spaces. Nothing is replaced
                                ' by three spaces and still goes through the same call.
                                .RefDist = QSSHPNET.InflateString((Me.RefDist.PadRight(3)), 3, "0", False)
                            Else
                                .RefDist = QSSHPNET.InflateString((Space(3)), 3, "0", False)
                            End If
                            If Not (Me.RefYear Is Nothing) Then
                                ' The year is padded to 4 and converted with the "XXXX" argument.
                                ' The host branch keeps only 2 characters, so "24" is written as
                                ' "24" plus two spaces here but as "24" there.
                                .RefYear = QSSHPNET.VBStrToQDBIYear((Me.RefYear.PadRight(4)), "XXXX")
                            Else
                                .RefYear = QSSHPNET.VBStrToQDBIYear((Space(4)), "XXXX")
                            End If
                            If Not (Me.PrNo Is Nothing) Then
                                ' PrNo uses 6 characters in both layouts. Each string field
                                ' follows the same rule: a Nothing value becomes spaces of the
                                ' slot width, so every such slot is written on every call.
                                .PrNo = QSSHPNET.VBStrToHPStr((Me.PrNo.PadRight(6)), 6)
                            Else
                                .PrNo = QSSHPNET.VBStrToHPStr((Space(6)), 6)
                            End If
                            If Not (Me.LineNo Is Nothing) Then
                                .LineNo = QSSHPNET.VBStrToHPStr((Me.LineNo.PadRight(4)), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr((Space(4)), 4)
                            End If
                            ' PadRight never shortens, so a Desc longer than 60 reaches
                            ' VBStrToHPStr at full length. Whatever trimming happens is up to that
                            ' helper.
                            If Not (Me.Desc Is Nothing) Then
                                .Desc = QSSHPNET.VBStrToHPStr((Me.Desc.PadRight(60)), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr((Space(60)), 60)
                            End If
                            If Not (Me.Seq Is Nothing) Then
                                .Seq = QSSHPNET.VBStrToHPStr((Me.Seq.PadRight(2)), 2)
                            Else
                                .Seq = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                            End If
                            ' AuditDate and AuditTime are value types, so they need no Nothing
                            ' check and are always converted. Here they go through the
                            ' unsigned-number converters, while the host branch uses the COMP
                            ' converters with the same 8, 0 arguments.
                            .AuditDate = QSSHPNET.VBDateToHPUnsignedNum(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToHPUnsignedNum(Me.AuditTime, 8, 0)
                            If Not (Me.AuditId Is Nothing) Then
                                ' AuditId fills an 8-character slot here, against 4 in the host
                                ' branch.
                                .AuditId = QSSHPNET.VBStrToHPStr((Me.AuditId.PadRight(8)), 8)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr((Space(8)), 8)
                            End If
                            ' This marshals the shared instance as it stands after the assignments
                            ' above.
                            Return sQDBIInt.AsString
                        End With
                    Catch ex As Exception
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
                ' Case Else takes every name other than QDBI, including Nothing and empty text,
                ' and writes the host layout.
                Case Else
                    Try
                        With sHPInt
                            If Not (Me.RefDist Is Nothing) Then
                                ' RefDist is only 2 wide in the host layout, so "7" becomes "7"
                                ' plus one space.
                                .RefDist = QSSHPNET.VBStrToHPStr((Me.RefDist.PadRight(2)), 2)
                            Else
                                .RefDist = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                            End If
                            If Not (Me.RefYear Is Nothing) Then
                                ' RefYear keeps only its first 2 characters' worth of slot here,
                                ' with no year conversion.
                                .RefYear = QSSHPNET.VBStrToHPStr((Me.RefYear.PadRight(2)), 2)
                            Else
                                .RefYear = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                            End If
                            If Not (Me.PrNo Is Nothing) Then
                                .PrNo = QSSHPNET.VBStrToHPStr((Me.PrNo.PadRight(6)), 6)
                            Else
                                .PrNo = QSSHPNET.VBStrToHPStr((Space(6)), 6)
                            End If
                            If Not (Me.LineNo Is Nothing) Then
                                ' LineNo gets a 4-character slot in both layouts.
                                .LineNo = QSSHPNET.VBStrToHPStr((Me.LineNo.PadRight(4)), 4)
                            Else
                                .LineNo = QSSHPNET.VBStrToHPStr((Space(4)), 4)
                            End If
                            If Not (Me.Desc Is Nothing) Then
                                .Desc = QSSHPNET.VBStrToHPStr((Me.Desc.PadRight(60)), 60)
                            Else
                                .Desc = QSSHPNET.VBStrToHPStr((Space(60)), 60)
                            End If
                            If Not (Me.Seq Is Nothing) Then
                                .Seq = QSSHPNET.VBStrToHPStr((Me.Seq.PadRight(2)), 2)
                            Else
                                .Seq = QSSHPNET.VBStrToHPStr((Space(2)), 2)
                            End If
                            ' The host layout stores the audit date and time through the COMP
                            ' converters rather than the unsigned-number ones used for QDBI.
                            .AuditDate = QSSHPNET.VBDateToCOMP(Me.AuditDate)
                            .AuditTime = QSSHPNET.VarToCOMP(Me.AuditTime, 8, 0)
                            If Not (Me.AuditId Is Nothing) Then
                                ' AuditId is padded to 4 here, half the QDBI width.
                                .AuditId = QSSHPNET.VBStrToHPStr((Me.AuditId.PadRight(4)), 4)
                            Else
                                .AuditId = QSSHPNET.VBStrToHPStr((Space(4)), 4)
                            End If
                            ' Returns the host text, whose length is 84, the value GetSize gives
                            ' for any name other than QDBI.
                            Return sHPInt.AsString
                        End With
                    Catch ex As Exception
                        ' This handler also catches failures raised inside the QSSHPNET
                        ' converters, so those too surface as a dialog followed by an
                        ' ApplicationException.
                        MsgBox("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString, MsgBoxStyle.OkOnly)
                        Throw New System.ApplicationException("Error in public AsString.  Class>GLDSYS and structure>PO_REQ_DESC.  message>" + ex.Message.ToString + "<stacktrace>" + ex.StackTrace.ToString)
                    End Try
            End Select
        End Function

    End Structure

End Class
