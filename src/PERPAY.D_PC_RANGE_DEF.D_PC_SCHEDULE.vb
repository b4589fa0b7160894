' Declares partial pieces of the PERPAY class: a QDBIStruct nested in D_PC_RANGE_DEF that turns
' fixed-length strings into its marshaled layout, plus byte/string helpers, and the D_PC_SCHEDULE
' field set with its own initializer and size query. Conversions go through unmanaged memory: a
' string is copied into an ANSI buffer and read back as the structure. Every helper reports a
' failure twice, first with a message box and then by throwing an ApplicationException carrying
' the same message and stack trace, so a dialog appears before the caller sees the exception.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase
Imports System.Runtime.InteropServices

Partial Public Class PERPAY
    Partial Public Structure D_PC_RANGE_DEF
        Implements IMasterfileRetriever

        Partial Private Structure QDBIStruct
            ''' <summary>
            ''' Internally uses the Marshall class to create the structure from a network stream
            ''' </summary>
            ''' <param name="str">The stream to be marshalled into a structure</param>
            ''' <returns>The structure after marshaling the stream</returns>
            Friend Function FromString(ByVal str As String) As D_PC_RANGE_DEF.QDBIStruct
                Try
                    ' The unmanaged size of the layout sets the padding length, so the ANSI copy
                    ' covers every byte the structure reads; with a size of 10, "AB" gains 8
                    ' trailing spaces.
                    Dim intSize As Integer = Marshal.SizeOf(Me)
                    ' A Nothing input is passed through unpadded and yields a zero pointer, which
                    ' is why the next steps must cope with a missing result.
                    Dim intPtr As System.IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(intSize)))
                    Dim strO As Object = Runtime.InteropServices.Marshal.PtrToStructure(intPtr, Me.GetType())
                    ' When no object comes back, as with the zero pointer from a Nothing input, a
                    ' default structure is returned instead.
                    Dim strP As QDBIStruct = If(strO Is Nothing, New QDBIStruct(), DirectCast(strO, QDBIStruct))
                    ' The buffer is released only after the structure has been copied out of it,
                    ' since the returned value no longer needs it.
                    System.Runtime.InteropServices.Marshal.FreeHGlobal(intPtr)
                    Return strP
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            ''' <summary>
            ''' Casts byte array to a string.
            ''' </summary>
            ''' <param name="byteArray">Byte array to cast to a string.</param>
            ''' <returns>String from byte array.</returns>
            ''' <remarks>Internally used by the IMasterFileRetriever implemented functions.</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String
                Try
                    ' This size is used only when the input is Nothing, to give a blank string of
                    ' the full record length.
                    Dim TmpSize As Integer = System.Runtime.InteropServices.Marshal.SizeOf(D_PC_RANGE_DEF.sQDBIInt)
                    'presize the internal field
                    If byteArray Is Nothing Then Return New String(Space(1), TmpSize)
                    Dim TmpStrBuilder As New System.Text.StringBuilder
                    'assume any non-set bytes would mask as blank since QDBI already
                    'forces strings to fixed lengths
                    For Each b As Byte In byteArray
                        ' Each byte becomes exactly one character, so the result has as many
                        ' characters as there were bytes; bytes 65 and 66 give "AB".
                        TmpStrBuilder.Append(Chr(b))
                    Next
                    'The only data that at this point should be in the string builder
                    'are the string rep of the bytes, as passed in.
                    Return TmpStrBuilder.ToString
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes two bytes per character, so "AB" becomes the four
                    ' bytes 65, 0, 66, 0.
                    Dim encoding As System.Text.Encoding = New System.Text.UnicodeEncoding()
                    ' A Nothing string makes GetBytes throw, which ends up in the message box and
                    ' ApplicationException below.
                    Return encoding.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_PC_RANGE_DEF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure

    Partial Public Structure D_PC_SCHEDULE
        Implements IMasterfileRetriever

        #Region " Property Variables "
            ''' <summary>
            ''' Tag, ExtraData and all the array fields stay Nothing unless the structure is built
            ''' through the constructor that takes a string.
            ''' </summary>
            Public Tag As Object
            Public ExtraData As Dictionary(Of String, Object)
            Public IsDirty As Boolean
            Public DiNo As String
            Public YrNo As String
            Public No As String
            Public ModelNo As String
            Public DiNoX As String
            Public YrNoX As String
            Public AuditDate As Date
            Public AuditTime As Integer
            Public AuditId As String
            Public BuNo As String
            Public Name As String
            Public MasterPay As Double
            Public DoctorPay As Double
            Public MiscBonus As Double
            Public ShiftDiff As Double
            Public CalcDefinition As Integer
            Public FteFactor As String
            Public CalcIncrease As String
            Public MaxStep As String
            Public BegStep As String
            Public StepIncPercent As Double
            Public RangeIncPercent As Double
            ''' <summary>
            ''' The constructor allocates this with upper bound 19, giving 20 elements, matching the
            ''' ArraySize value; the other sized arrays follow the same bound-equals-attribute
            ''' pattern.
            ''' </summary>
            <ArraySize(19)> Public LongBonus() As Double
            <ArraySize(19)> Public LongInc() As Integer
            Public PctFlag As String
            Public RangeType As String
            Public Kind As String
            Public AdvanceType As String
            Public AdvanceVector As String
            Public RangeIncType As String
            Public MdType As String
            Public RoundRule As Integer
            Public PayClass As String
            Public StepIncType As String
            Public CalcPriority As String
            Public DefaultCalendar As Integer
            Public FaCutoffDate As Date
            Public PaySchedule As String
            Public PayType As String
            Public PayTypeBonusNlu As String
            Public PayRate As String
            Public RetBaseRate As String
            Public PayCalcRule As String
            <ArraySize(5)> Public PaySplitFlagNlu() As String
            Public IncStepValue As String
            Public Cm4Base As Double
            Public LongRule As String
            Public BonRoundRule As String
            <ArraySize(31)> Public BenMaskX() As String
            Public NopAdditional As String
            Public NopOther As String
            <ArraySize(2)> Public EffectiveDate() As Date
            Public DegreeBonusCode As String
            Public LongBonusCode As String
            <ArraySize(31)> Public BenMaskX2() As String
            Public Rfu38 As String

        #End Region

        ''' <summary>
        ''' These shared default instances exist only so GetSize can measure the marshaled size of
        ''' each layout without building a record.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct()
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct()

        ''' <summary>
        ''' A VB structure cannot declare a parameterless instance constructor, so the unused
        ''' argument is what allows this initializer to exist; a plain default value leaves every
        ''' array Nothing.
        ''' </summary>
        Public Sub New(ByVal dummy As String)
            Tag = New Object()
            ExtraData = New Dictionary(Of String, Object)()
            LongBonus = New Double(19) {}
            LongInc = New Integer(19) {}
            PaySplitFlagNlu = New String(5) {}
            BenMaskX = New String(31) {}
            EffectiveDate = New Date(2) {}
            BenMaskX2 = New String(31) {}
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            ' The test trims and upper-cases its input, so " qdbi " selects the QDBI size; any
            ' other text, including an empty string, falls to the HP layout size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return Marshal.SizeOf(sQDBIInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeQDBI.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            Else
                Try
                    Return Marshal.SizeOf(sHPInt)
                Catch ex As Exception
                    MsgBox("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in GetSizeMPE.  Class>PERPAY and structure>D_PC_SCHEDULE.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try
            End If
        End Function

    End Structure

End Class
