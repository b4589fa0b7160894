' Defines the fixed-width character record behind the QDBI format of D_EMP_BEN_HDR and converts it
' to and from one flat string. AsString marshals the structure into unmanaged memory, copies the
' bytes out and turns each byte into one character through ByteArrayToString. FromString does the
' reverse: it writes the string as ANSI bytes and marshals them back into a new QDBIStruct. Field
' order and SizeConst values fix every byte offset, so the string form is positional and each
' field owns a fixed slice of it. Callers fill the fields and call AsString, or assign the result
' of FromString and then read the fields.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data
Imports LorroZo.TELTANORNetBase
Imports LorroZo.QSSNETShared

Partial Public Class BENMGT
    Partial Public Structure D_EMP_BEN_HDR
        Implements IMasterfileRetriever

        ''' <summary>
        ''' Each Char array is marshaled inline at its SizeConst length and laid out in declaration
        ''' order. At one byte per character under ANSI marshaling, the 34 fields add up to a
        ''' 153-byte record. Inserting, removing, reordering or resizing any field moves every later
        ''' offset and changes how existing record strings decode.
        ''' </summary>
        Private Structure QDBIStruct
            ''' <summary>
            ''' BehDist starts the record at offset 0 and BehPlSsn follows at offsets 3 to 11, so
            ''' the first twelve characters of a record string belong to these two fields.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
            Friend BehDist() As Char                        '#1000: DISTRIB: 1  X        3
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
            Friend BehPlSsn() As Char                       '#1001: PLAN SSN: 1  X       9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehPkg() As Char                         '#1002: PKG: 1  X    2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
            Friend BehLvl() As Char                         '#1003: LVL: 1  X      4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehPackage() As Char                   '#1004: PACKAGE: 1  X      2
            ''' <summary>
            ''' The three 8-character audit fields sit at offsets 20, 28 and 36, and BehSeq then
            ''' starts at 44.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehAuditDate() As Char                  '#1005: DATE: 1  X      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehAuditTime() As Char                       '#1006: 1  9      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehAuditId() As Char                       '#1007: 1  X      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
             Friend BehSeq() As Char                       '#1008: 1  89       4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=4)> _
             Friend BehDftLevel() As Char                       '#1009: 1  9     4
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehDateEligible() As Char                       '#1010: 1  9      8
            ''' <summary>
            ''' BehDateEligible, BehDateStart and BehDateEnd occupy offsets 52, 60 and 68, eight
            ''' characters each, kept as raw characters with no date conversion in this structure.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehDateStart() As Char                       '#1011: 1  9      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehDateEnd() As Char                       '#1012: 1  9      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehStatus() As Char                        '#1013: STATUS: 1  X      2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehFteCalc() As Char                       '#1014: 1  X         2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehFteLock() As Char                       '#1015: 1  X      2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehFte() As Char                       '#1016: 1  9      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehBuNo() As Char                       '#1017: 1  9      2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
            Friend BehAllocOpt() As Char                 '#1017a: 1    X      2
            ''' <summary>
            ''' BehEmpePercent and BehEmprPercent hold 8 characters each at offsets 94 and 102. The
            ''' picture in their comments describes the stored text, and this structure copies that
            ''' text without numeric conversion.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehEmpePercent() As Char            '#1017b: 1  9(5)V9(2)  8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
             Friend BehEmprPercent() As Char            '#1017c: 1  9(5)V9(2)  8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=3)> _
             Friend BehWsDi() As Char                '#1018: W. S.  DI: 1 XXX  3
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=9)> _
             Friend BehWsSsn() As Char               '#1019: W.S. SSN: 1 X(9)  9
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehSection125() As Char                      '#1020: 1  X      2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehPrimary() As Char                 '#1021: 1  X     2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
             Friend BehCobra() As Char                 '#1022: 1  X     2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
               Friend BehUserFieldM() As Char             '#1023: 1  X     2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
               Friend BehUserFieldD() As Char             '#1024: 1  X     2
            ''' <summary>
            ''' BehDateEligibleEnd starts at offset 132, directly after the two user fields, and
            ''' ends at 139.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
               Friend BehDateEligibleEnd() As Char                       '#NNNN: 1  9      8
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
               Friend BehSalaryCalc() As Char                        '#NNNN: 1  X         2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=2)> _
               Friend BehSalaryLock() As Char                       '#NNNN: 1  X      2
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=7)> _
               Friend BehBaseSalary() As Char                       '#NNNN: 1  S9(9)V9(2)      7
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
               Friend BehRecalcNeeded() As Char                      '#NNNN: 1  X       1
            ''' <summary>
            ''' BehVbas is the last byte, at offset 152. Appending a field after it lengthens the
            ''' record without moving any earlier offset.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=1)> _
               Friend BehVbas() As Char                        '#NNNN: 1  X   1


            ''' <summary>
            ''' Builds the record text in four steps. SizeOf gives the marshaled length,
            ''' StructureToPtr lays the fields into a freshly allocated unmanaged block, Copy moves
            ''' that block into byteArray, and ByteArrayToString maps each byte to one character.
            ''' The result is therefore SizeOf characters long, 153 for this layout.
            ''' </summary>
            Friend Function AsString() As String
                Try
                    Dim lSize As Integer
                    lSize = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                    Dim byteArray(System.Runtime.InteropServices.Marshal.SizeOf(Me) - 1) As Byte
                    Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(lSize)
                    Try
                        System.Runtime.InteropServices.Marshal.StructureToPtr(Me, ptr, True)
                        System.Runtime.InteropServices.Marshal.Copy(ptr, byteArray, 0, lSize)
                    Finally
                        ' FreeHGlobal sits in Finally so the unmanaged block is released even when
                        ' StructureToPtr or Copy throws.
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                    End Try
                    AsString = ByteArrayToString(byteArray)
                Catch e As Exception
                    MsgBox("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Returns a new structure and leaves Me unchanged, so callers must assign the result.
            ''' A shorter str is first padded with spaces to one full record, because
            ''' PtrToStructure reads SizeOf bytes from the copy.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try
                    With Me
                        Dim lSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(Me)
                        Dim ptr As IntPtr
                        ' StringToHGlobalAnsi writes one ANSI byte per character plus a
                        ' terminating null. PadRight never truncates, so a string longer than
                        ' lSize is kept whole and only its first lSize bytes are read. For
                        ' example, a 100-character str becomes 153 characters, the last 53 of them
                        ' spaces.
                        ptr = System.Runtime.InteropServices.Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(lSize)))
                        ' PtrToStructure builds a boxed QDBIStruct from the unmanaged block and
                        ' CType unboxes it. Me supplies only the type and the size.
                        Dim s As QDBIStruct = CType(System.Runtime.InteropServices.Marshal.PtrToStructure(ptr, Me.GetType()), QDBIStruct)
                        System.Runtime.InteropServices.Marshal.FreeHGlobal(ptr)
                        Return s
                    End With
                Catch e As Exception
                    MsgBox("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Converts each byte with Chr, giving exactly one character per byte in order. A
            ''' 153-byte array therefore yields a 153-character string whose offsets match the
            ''' record offsets. For Nothing it returns spaces, as many as SizeOf reports for
            ''' sQDBIInt.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim lsize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CType(Space(1), Char), lsize)
                    Else
                        Dim sb As New System.Text.StringBuilder()
                        For Each b As Byte In byteArray
                            sb.Append(Chr(b))
                        Next
                        Return sb.ToString()
                    End If
                Catch e As Exception
                    MsgBox("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Encodes str as UTF-16 little-endian, two bytes per character with no byte order
            ''' mark, so a 153-character record gives 306 bytes. This is a different byte form from
            ''' the one-byte-per-character text that AsString produces.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New System.Text.UnicodeEncoding().GetBytes(str)
                Catch e As Exception
                    MsgBox("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>" & "BENMGT" & " and structure>" & "D_EMP_BEN_HDR" & ".  message>" & e.Message.ToString & "<stacktrace>" & e.StackTrace.ToString)
                End Try
            End Function
        End Structure

    End Structure
End Class
