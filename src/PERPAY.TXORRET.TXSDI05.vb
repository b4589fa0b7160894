' Converts TXSDI05 records, and TXORRET layouts, between .NET field values and fixed-width
' character records in two layouts: QDBI, chosen when the format text trims and upper-cases to
' "QDBI", and HP for any other text. The public AsString encodes each field with a QSSHPNET
' converter into a shared layout structure. That structure is then marshaled to native memory and
' read back with one character per byte. FromString goes the other way: it pads the text, marshals
' it into the shared layout, and decodes each field into a new TXSDI05. The shared instances
' sHPInt and sQDBIInt are overwritten by every call, so they keep the last record handled.
Imports System
Imports System.Runtime.InteropServices
Imports System.Text
Imports LorroZo.TELTANORNetBase

Partial Public Class PERPAY
#Region "Structures"

    Partial Public Structure TXORRET
        Implements IMasterfileRetriever

#Region "COMP Structures"

        ''' <summary>
        ''' HP layout of a TXORRET record. It has six fixed-width character arrays that are
        ''' marshaled in declaration order, so the field order and each SizeConst fix every byte
        ''' offset. The dates, audit id and rates take 4 characters each and the comment takes 30.
        ''' </summary>
        Private Structure HPStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TxorretEffDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TxorretAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TxorretAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend TxorretComment() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TxorretCeRate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend TxorretCrRate() As Char


            ''' <summary>
            ''' Turns the layout into a record string by marshaling it into a native block of
            ''' Marshal.SizeOf bytes and copying that block into a managed array. ByteArrayToString
            ''' then maps each byte to one character, so the string length equals the record size.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        ' Each field is written at the width set by its MarshalAs attribute, in
                        ' declaration order.
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        ' Sits in Finally so the native block is released even when StructureToPtr
                        ' or Copy throws.
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception

                    ' Every handler in this file shows a message box before rethrowing, which
                    ' holds up an interactive run until the box is dismissed. The
                    ' ApplicationException carries the original message and stack trace only as
                    ' text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Builds a new structure from the first Marshal.SizeOf bytes of the ANSI form of str.
            ''' Characters beyond that length are ignored, and the instance it is called on is not
            ''' changed. A shorter str is first padded with spaces to one full record.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    ' StringToHGlobalAnsi writes one byte per character in the system ANSI code
                    ' page, so each padded character lands in one byte of the layout.
                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim hps = CType(Marshal.PtrToStructure(ptr, [GetType]()), HPStruct)
                    ' The block is freed only after PtrToStructure has copied its bytes into the
                    ' returned layout.
                    Marshal.FreeHGlobal(ptr)
                    Return hps
                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Maps each byte to the character Chr gives for it, so a 50-byte array becomes a
            ''' 50-character string. A null array instead yields a blank string as long as the
            ''' shared HP instance's marshaled size.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sSize As Integer = Marshal.SizeOf(sHPInt)
                    If (byteArray Is Nothing) Then

                        Return New [String](CChar(Space(1)), sSize)
                    End If

                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString
                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' UnicodeEncoding yields two little-endian bytes per character, unlike the one byte
            ''' per character of the ANSI path, so a 4-character field becomes 8 bytes here.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)


                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure
#End Region

#Region "QDBI Structures"


        ''' <summary>
        ''' QDBI layout of the same six TXORRET fields in the same order, with 8-character dates and
        ''' audit id and 6-character rates. The widths declared here add up to 8+8+8+30+6+6 = 66
        ''' characters, against 4+4+4+30+4+4 = 50 for the HP layout.
        ''' </summary>
        Private Structure QDBIStruct

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend TxorretEffDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend TxorretAuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=8)> _
            Friend TxorretAuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend TxorretComment() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend TxorretCeRate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend TxorretCrRate() As Char


            ''' <summary>
            ''' Follows the same marshal, copy and map sequence as the HP AsString, sized by this
            ''' QDBI layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Parses str the way the HP FromString does, but pads to the QDBI record size and
            ''' returns a new layout without changing this one.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim hps = CType(Marshal.PtrToStructure(ptr, [GetType]()), QDBIStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hps
                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' The blank fallback for a null array is sized by the shared QDBI instance instead of
            ''' the HP one.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    Dim sSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If (byteArray Is Nothing) Then

                        Return New [String](CChar(Space(1)), sSize)
                    End If

                    Dim sb As New StringBuilder
                    For Each b As Byte In byteArray
                        sb.Append(Chr(b))
                    Next

                    Return sb.ToString
                Catch ex As Exception

                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    Return New UnicodeEncoding().GetBytes(str)


                Catch ex As Exception

                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>TXORRET.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
        End Structure
#End Region

    End Structure

#End Region
#Region "Structures"
    Partial Public Structure TXSDI05
        Implements IMasterfileRetriever
#Region "Instance Data"
        ''' <summary>
        ''' Tag, ExtraData and IsDirty are neither read nor written by the conversions shown, so
        ''' they are not carried in either record layout.
        ''' </summary>
        Public Tag As Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean
        Public Txsdi05EffDate As Date
        Public Txsdi05AuditDate As Date
        Public Txsdi05AuditId As String
        Public Txsdi05Comment As String
        ''' <summary>
        ''' Rate is typed Object. FromString stores whatever HPUnsignedNumToVar or COMPToVar
        ''' returns, and AsString hands the value back to the matching encoder.
        ''' </summary>
        Public Txsdi05Rate As Object
        ''' <summary>
        ''' GrossMax is encoded with the arguments 9 and 2 in both layouts and decoded with 2 (QDBI)
        ''' or with 9 and 2 (HP). Changing one side of a pair means changing the other.
        ''' </summary>
        Public Txsdi05GrossMax As Double

#End Region

        ''' <summary>
        ''' Shared scratch layouts. Every AsString or FromString call on any TXSDI05 overwrites one
        ''' of them, so each keeps the latest record until the next call.
        ''' </summary>
        Private Shared sHPInt As HPStruct = Nothing
        Private Shared sQDBIInt As QDBIStruct = Nothing
        ''' <summary>
        ''' Visual Basic structures cannot declare a parameterless Sub New, so this constructor
        ''' takes an argument it never reads. It is what gives Tag and ExtraData non-null values; a
        ''' default TXSDI05 leaves them Nothing.
        ''' </summary>
        Sub New(ByVal dummy As String)
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
        End Sub
        ''' <summary>
        ''' Returns the marshaled record length for the format. The text is trimmed and case-folded
        ''' here, so "qdbi" or " QDBI" also selects the QDBI size, and every other value gives the
        ''' HP size.
        ''' </summary>
        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    ' Marshal.SizeOf depends only on the layout's declared widths, so the shared
                    ' instance does not need to hold data first.
                    Return Marshal.SizeOf(sQDBIInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)

                Catch ex As Exception

                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End If
        End Function
        ''' <summary>
        ''' Fills the shared layout for the chosen format field by field from this instance, then
        ''' returns that layout's string of one character per byte. Nothing, an empty string or any
        ''' text other than QDBI after trimming and upper-casing selects the HP branch.
        ''' </summary>
        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString
            Dim Temp As String = Trim(UCase(DataFormatString))
            If Temp = "QDBI" Then
                Try
                    With sQDBIInt
                        ' QDBI dates go through the unsigned-number converter, whereas HP dates
                        ' use the COMP one. FromString reverses this with HPUnsignedNumToVBDate.
                        .Txsdi05EffDate = CType(QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(Txsdi05EffDate), Char())
                        .Txsdi05AuditDate = CType(QSSNETBase.QSSHPNET.VBDateToHPUnsignedNum(Txsdi05AuditDate), Char())
                        ' A null AuditId becomes 8 spaces. PadRight only lengthens, so "ABC"
                        ' becomes "ABC" plus five spaces, while an id longer than 8 reaches the
                        ' converter at full length with width 8.
                        If Txsdi05AuditId IsNot Nothing Then
                            .Txsdi05AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Txsdi05AuditId.PadRight(8), 8), Char())
                        Else
                            .Txsdi05AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(8), 8), Char())
                        End If
                        If Txsdi05Comment IsNot Nothing Then
                            .Txsdi05Comment = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Txsdi05Comment.PadRight(30), 30), Char())
                        Else
                            .Txsdi05Comment = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' These converter arguments are paired with the decoding in FromString:
                        ' (0, 6) here against 6 there for Rate, and (9, 2) here against 2 there
                        ' for GrossMax.
                        .Txsdi05Rate = CType(QSSNETBase.QSSHPNET.VarToHPUnsignedNum(Txsdi05Rate, 0, 6), Char())
                        .Txsdi05GrossMax = CType(QSSNETBase.QSSHPNET.VarToQDBISignedNum(Txsdi05GrossMax, 9, 2), Char())
                        ' Returning inside With ends the method and leaves the shared QDBI layout
                        ' holding this record.
                        Return sQDBIInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                ' The HP branch keeps the same field order but uses COMP converters for the dates
                ' and Rate, COMP3 for GrossMax, and a 4-character audit id, so "AB" becomes "AB"
                ' plus two spaces.
                Try
                    With sHPInt
                        .Txsdi05EffDate = CType(QSSNETBase.QSSHPNET.VBDateToCOMP(Txsdi05EffDate), Char())
                        .Txsdi05AuditDate = CType(QSSNETBase.QSSHPNET.VBDateToCOMP(Txsdi05AuditDate), Char())
                        If Txsdi05AuditId IsNot Nothing Then
                            .Txsdi05AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Txsdi05AuditId.PadRight(4), 4), Char())
                        Else
                            .Txsdi05AuditId = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(4), 4), Char())
                        End If
                        If Txsdi05Comment IsNot Nothing Then
                            .Txsdi05Comment = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Txsdi05Comment.PadRight(30), 30), Char())
                        Else
                            .Txsdi05Comment = CType(QSSNETBase.QSSHPNET.VBStrToHPStr(Space(30), 30), Char())
                        End If
                        ' VarToCOMP with (0, 6) and VarToCOMP3 with (9, 2) are paired with
                        ' COMPToVar with 6 and COMP3ToVar with (9, 2) in FromString, so keep both
                        ' sides in step.
                        .Txsdi05Rate = CType(QSSNETBase.QSSHPNET.VarToCOMP(Txsdi05Rate, 0, 6), Char())
                        .Txsdi05GrossMax = CType(QSSNETBase.QSSHPNET.VarToCOMP3(Txsdi05GrossMax, 9, 2), Char())
                        Return sHPInt.AsString
                    End With
                Catch ex As Exception
                    MsgBox("Error in public AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in public AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function
        ''' <summary>
        ''' Decodes str into a new TXSDI05 and leaves this instance unchanged. The text passes
        ''' through the shared layout's FromString, the parsed layout is stored back in the shared
        ''' field, and each field is then converted to its .NET type. It picks the format with the
        ''' same trim and upper-case test as AsString.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As TXSDI05
            Try
                ' Built with the one-argument constructor so the result has non-null Tag and
                ' ExtraData; IsDirty stays False.
                Dim tempObj As TXSDI05 = New TXSDI05(Nothing)
                Dim Temp As String = Trim(UCase(DataFormatString))
                If Temp = "QDBI" Then
                    ' The layout's FromString returns a new value and leaves the one it is called
                    ' on as it was. Assigning the result back is what lets the field reads below
                    ' see the parsed text.
                    sQDBIInt = sQDBIInt.FromString(str)
                    tempObj.Txsdi05EffDate = CType(QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.Txsdi05EffDate, Char())), Date)
                    tempObj.Txsdi05AuditDate = CType(QSSNETBase.QSSHPNET.HPUnsignedNumToVBDate(CType(sQDBIInt.Txsdi05AuditDate, Char())), Date)
                    tempObj.Txsdi05AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Txsdi05AuditId, Char()))
                    tempObj.Txsdi05Comment = QSSNETBase.QSSHPNET.HPStrToVBStr(CType(sQDBIInt.Txsdi05Comment, Char()))
                    tempObj.Txsdi05Rate = CType(QSSNETBase.QSSHPNET.HPUnsignedNumToVar(CType(sQDBIInt.Txsdi05Rate, Char()), 6), Object)
                    ' QDBI GrossMax is decoded with the single argument 2, whereas the HP branch
                    ' below passes 9 and 2.
                    tempObj.Txsdi05GrossMax = CType(QSSNETBase.QSSHPNET.QDBISignedNumToVar(CType(sQDBIInt.Txsdi05GrossMax, Char()), 2), Double)
                Else
                    sHPInt = sHPInt.FromString(str)
                    tempObj.Txsdi05EffDate = CType(QSSNETBase.QSSHPNET.COMPToVBDate(CType(sHPInt.Txsdi05EffDate, Char())), Date)
                    tempObj.Txsdi05AuditDate = CType(QSSNETBase.QSSHPNET.COMPToVBDate(CType(sHPInt.Txsdi05AuditDate, Char())), Date)
                    tempObj.Txsdi05AuditId = QSSNETBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.Txsdi05AuditId, Char()))
                    tempObj.Txsdi05Comment = QSSNETBase.QSSHPNET.HPStrToVBStr(CType(sHPInt.Txsdi05Comment, Char()))
                    tempObj.Txsdi05Rate = CType(QSSNETBase.QSSHPNET.COMPToVar(CType(sHPInt.Txsdi05Rate, Char()), 6), Object)
                    tempObj.Txsdi05GrossMax = CType(QSSNETBase.QSSHPNET.COMP3ToVar(CType(sHPInt.Txsdi05GrossMax, Char()), 9, 2), Double)
                End If
                Return tempObj
            Catch ex As Exception
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New System.ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

            End Try
        End Function
        ''' <summary>
        ''' obj is not read. The record always comes from this instance's own fields through
        ''' AsString.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements QSSNETBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Returns the new TXSDI05 built by FromString, typed as the interface; this instance keeps
        ''' its own field values.
        ''' </summary>
        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As QSSNETBase.IMasterfileRetriever Implements QSSNETBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
        Partial Private Structure HPStruct

            ''' <summary>
            ''' HP layout for TXSDI05. The dates, audit id and rate take 4 characters each, the
            ''' comment 30 and GrossMax 6, marshaled in this order, which fixes each field's byte
            ''' offset in the record.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Txsdi05EffDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Txsdi05AuditDate() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Txsdi05AuditId() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=30)> _
            Friend Txsdi05Comment() As Char

            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=4)> _
            Friend Txsdi05Rate() As Char

            ''' <summary>
            ''' GrossMax is the only 6-character field in this layout, so a record string must hold
            ''' 6 characters after the rate.
            ''' </summary>
            <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, sizeconst:=6)> _
            Friend Txsdi05GrossMax() As Char


            ''' <summary>
            ''' Marshals this layout and returns one character per byte, as the TXORRET layouts do;
            ''' the string length equals Marshal.SizeOf of the layout.
            ''' </summary>
            Friend Function AsString() As String
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)
                    Dim byteArray As Byte() = New Byte(Marshal.SizeOf(Me) - 1) {}
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(size)

                    Try
                        Marshal.StructureToPtr(Me, ptr, True)
                        Marshal.Copy(ptr, byteArray, 0, size)
                    Finally
                        Marshal.FreeHGlobal(ptr)
                    End Try

                    Return ByteArrayToString(byteArray)
                Catch ex As Exception

                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function
            ''' <summary>
            ''' Reads Marshal.SizeOf bytes of the space-padded ANSI text into a new layout. The
            ''' instance it is called on stays as it was, which is why the public FromString assigns
            ''' the result to sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct
                Try

                    Dim size As Integer = Marshal.SizeOf(Me)

                    Dim ptr As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(size)))
                    Dim hps = CType(Marshal.PtrToStructure(ptr, [GetType]()), HPStruct)
                    Marshal.FreeHGlobal(ptr)
                    Return hps
                Catch ex As Exception

                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New System.ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>TXSDI05.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)

                End Try
            End Function

        End Structure
    End Structure
#End Region
End Class
