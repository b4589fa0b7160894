' Parses a fixed-width text record in one of two layouts into the D_EMP_JOB_HIST structure, and
' exposes that conversion and its reverse through IMasterfileRetriever. HPStruct and QDBIStruct
' describe the two layouts as runs of fixed-length character arrays. Each can write itself out as
' a string of one character per byte (AsString) or be filled from such a string (FromString),
' passing through unmanaged memory. The public FromString picks the layout from the format name
' and parses the text into sHPInt or sQDBIInt, which keep the last parsed record. It then converts
' each raw field into the outer structure's members with per-type helpers.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase
Imports LorroZo.TELTANORNetBase.QSSHPNET

#End Region

Partial Public Class PERPAY

    Partial Public Structure D_EMP_JOB_HIST
        Implements IMasterfileRetriever

        'change base field list to Type
        'Fields

        'end change base field list to Type

        Private Structure HPStruct
            ''' <summary>
            ''' Layout used for every format name other than QDBI. The SizeConst values add up to
            ''' 100, and with one byte per character the marshalled image and its text form are both
            ''' 100 characters long. Field order here is byte order, so reordering or resizing a
            ''' field shifts every later field.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn0() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Dist() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Friend Ssn10() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn1() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend Year() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend DiNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend YrNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositionNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend Percent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend TotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PayAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend AuditTime() As Char

            ''' <summary>
            ''' Builds the text image by marshalling the structure into a temporary unmanaged buffer
            ''' of its own size and copying those bytes back into a managed array. Each byte then
            ''' becomes one character, so the result has exactly Marshal.SizeOf characters.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim theSize As Integer = Marshal.SizeOf(Me)
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim theArrayPointer As IntPtr = Marshal.AllocHGlobal(theSize)
                    Try
                        Marshal.StructureToPtr(Me, theArrayPointer, True)
                        Marshal.Copy(theArrayPointer, ByteArray, 0, theSize)
                    Finally
                        ' Freeing in Finally means a failed marshal or copy does not leave the
                        ' unmanaged buffer allocated.
                        Marshal.FreeHGlobal(theArrayPointer)
                    End Try
                    AsString = ByteArrayToString(ByteArray)
                Catch ex As Exception
                    ' Each failure is shown in a message box and then rethrown as an
                    ' ApplicationException whose text carries the original message and stack
                    ' trace. The original exception is not attached as InnerException, so callers
                    ' only see the combined text.
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Returns a new HPStruct parsed from text and leaves the instance it is called on
            ''' unchanged, so the caller must keep the result, as the public FromString does with
            ''' sHPInt.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As HPStruct

                Try
                    Dim theSize As Integer = Marshal.SizeOf(Me)
                    ' Padding with spaces to the structure size makes the ANSI buffer at least as
                    ' long as what PtrToStructure reads. For example, a 10-character input becomes
                    ' 100 bytes whose last 90 are spaces. Longer input is not trimmed; its
                    ' characters after the 100th are simply never read.
                    Dim theArrayPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(theSize)))
                    Dim convStruct As HPStruct = DirectCast(Marshal.PtrToStructure(theArrayPointer, Me.GetType), HPStruct)
                    ' PtrToStructure has already copied the bytes into managed arrays, so the
                    ' buffer can be freed before the copy is returned.
                    Marshal.FreeHGlobal(theArrayPointer)
                    Return convStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Converts each byte into one character with Chr, so the string length equals the byte
            ''' count. Values above 127 are converted by Chr according to the current code page.
            ''' </summary>
            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' The size is used only when the array is Nothing, which yields a string of
                    ' that many spaces (100 here), the same length a real image would have.
                    Dim theSize As Integer = Marshal.SizeOf(sHPInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), theSize)
                    Else
                        Dim SB As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            SB.Append(Chr(b))
                        Next
                        ByteArrayToString = SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Encodes as UTF-16, two bytes per character, so its output is twice as long as the
            ''' one-byte-per-character images that AsString and FromString handle and is not a
            ''' structure image.
            ''' </summary>
            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim Encoder As New System.Text.UnicodeEncoding
                    Return Encoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure

        ''' <summary>
        ''' Layout used when the format name is QDBI. Its SizeConst values add up to 118. Several
        ''' fields are wider than their HP counterparts: dates are 8 against 4, PayAmount 12 against
        ''' 6, and Percent 8 against 4. It has no separate Ssn0, Dist, Ssn10, Ssn1, Year, DiNo, YrNo
        ''' or PositionNo fields.
        ''' </summary>
        Private Structure QDBIStruct
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=3)> Friend DiSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=9)> Friend Ssn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend YrSsn() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend PositNo() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateStart() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend DateEnd() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SalarySched() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=4)> Friend RangeOrClass() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend [Step]() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend Percent() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend PrimePosFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend SeniorityFlag() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend TotSeniorityHrs() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=12)> Friend PayAmount() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend JobFte() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Friend JobCode() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=2)> Friend ExperienceType() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditId() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditDate() As Char
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Friend AuditTime() As Char

            ''' <summary>
            ''' Same marshalling steps as HPStruct.AsString, producing 118 characters.
            ''' </summary>
            Friend Function AsString() As String

                Try
                    Dim theSize As Integer = Marshal.SizeOf(Me)
                    Dim ByteArray(Marshal.SizeOf(Me) - 1) As Byte
                    Dim theArrayPointer As IntPtr = Marshal.AllocHGlobal(theSize)
                    Try
                        Marshal.StructureToPtr(Me, theArrayPointer, True)
                        Marshal.Copy(theArrayPointer, ByteArray, 0, theSize)
                    Finally
                        Marshal.FreeHGlobal(theArrayPointer)
                    End Try
                    AsString = ByteArrayToString(ByteArray)
                Catch ex As Exception
                    MsgBox("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal AsString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            ''' <summary>
            ''' Same parsing as HPStruct.FromString, padding input to 118 characters; the caller
            ''' must keep the returned value.
            ''' </summary>
            Friend Function FromString(ByVal str As String) As QDBIStruct

                Try
                    Dim theSize As Integer = Marshal.SizeOf(Me)
                    Dim theArrayPointer As IntPtr = Marshal.StringToHGlobalAnsi(If(str Is Nothing, str, str.PadRight(theSize)))
                    Dim convStruct As QDBIStruct = DirectCast(Marshal.PtrToStructure(theArrayPointer, Me.GetType), QDBIStruct)
                    Marshal.FreeHGlobal(theArrayPointer)
                    Return convStruct
                Catch ex As Exception
                    MsgBox("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in Internal FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function ByteArrayToString(ByVal byteArray() As Byte) As String

                Try
                    ' Only the Nothing case uses this size, giving 118 spaces.
                    Dim theSize As Integer = Marshal.SizeOf(sQDBIInt)
                    If byteArray Is Nothing Then
                        ByteArrayToString = New String(Space(1), theSize)
                    Else
                        Dim SB As New System.Text.StringBuilder
                        For Each b As Byte In byteArray
                            SB.Append(Chr(b))
                        Next
                        ByteArrayToString = SB.ToString
                    End If
                Catch ex As Exception
                    MsgBox("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in ByteArrayToString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()

                Try
                    Dim Encoder As New System.Text.UnicodeEncoding
                    Return Encoder.GetBytes(str)
                Catch ex As Exception
                    MsgBox("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                    Throw New ApplicationException("Error in StringToByteArray.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                End Try

            End Function

        End Structure


        'no public ASFieldList property
        'no ASFieldList property

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As D_EMP_JOB_HIST

            ' Declared outside the Try so the filled value can be returned after it.
            Dim convStruct As D_EMP_JOB_HIST

            Try
                ' Both branches start from this value and overwrite the members they map. In the
                ' QDBI branch Ssn0 and Ssn10 are not assigned, so they keep whatever this
                ' construction gives them.
                convStruct = New D_EMP_JOB_HIST(Nothing)
                ' Case and surrounding spaces are ignored, so " qdbi" selects the QDBI layout.
                ' Every other name, including an empty one, falls through to the HP layout.
                Dim upperDataFormatString As String = Trim(UCase(DataFormatString))
                Select Case upperDataFormatString
                    Case "QDBI"
                        ' The parsed record replaces the previous one in sQDBIInt before its
                        ' fields are converted one by one.
                        sQDBIInt = sQDBIInt.FromString(str)
                        convStruct.DiSsn = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        convStruct.Ssn = HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        convStruct.YrSsn = QDBIYearToVBStr(sQDBIInt.YrSsn, "XX")
                        ' QDBI has no separate source fields for these, so Dist, DiNo, Ssn1, Year,
                        ' YrNo and PositionNo are filled from the same DiSsn, Ssn, YrSsn and
                        ' PositNo source fields as their first copies. They therefore always equal
                        ' those first copies.
                        convStruct.Dist = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        convStruct.Ssn1 = HPUnsignedNumToVar(sQDBIInt.Ssn, 0)
                        convStruct.Year = QDBIYearToVBStr(sQDBIInt.YrSsn, "XX")
                        convStruct.PositNo = HPUnsignedNumToVar(sQDBIInt.PositNo, 0)
                        convStruct.DiNo = DeflateString(sQDBIInt.DiSsn, 2, "0", True)
                        convStruct.YrNo = QDBIYearToVBStr(sQDBIInt.YrSsn, "XX")
                        convStruct.PositionNo = HPUnsignedNumToVar(sQDBIInt.PositNo, 0)
                        ' QDBI dates are 8 characters and go through HPUnsignedNumToVBDate, while
                        ' the HP branch decodes its 4-character dates with COMPToVBDate.
                        convStruct.DateStart = HPUnsignedNumToVBDate(sQDBIInt.DateStart)
                        convStruct.DateEnd = HPUnsignedNumToVBDate(sQDBIInt.DateEnd)
                        convStruct.SalarySched = HPStrToVBStr(sQDBIInt.SalarySched)
                        convStruct.RangeOrClass = HPStrToVBStr(sQDBIInt.RangeOrClass)
                        convStruct.Step = HPStrToVBStr(sQDBIInt.Step)
                        ' The second argument is 4 for Percent and JobFte and 2 for
                        ' TotSeniorityHrs and PayAmount, the same values passed as the last
                        ' argument for these members in the HP branch.
                        convStruct.Percent = QDBISignedNumToVar(sQDBIInt.Percent, 4)
                        convStruct.PrimePosFlag = HPStrToVBStr(sQDBIInt.PrimePosFlag)
                        convStruct.SeniorityFlag = HPStrToVBStr(sQDBIInt.SeniorityFlag)
                        convStruct.TotSeniorityHrs = QDBISignedNumToVar(sQDBIInt.TotSeniorityHrs, 2)
                        convStruct.PayAmount = QDBISignedNumToVar(sQDBIInt.PayAmount, 2)
                        convStruct.JobFte = QDBISignedNumToVar(sQDBIInt.JobFte, 4)
                        convStruct.JobCode = HPUnsignedNumToVar(sQDBIInt.JobCode, 0)
                        convStruct.ExperienceType = HPStrToVBStr(sQDBIInt.ExperienceType)
                        convStruct.AuditId = HPStrToVBStr(sQDBIInt.AuditId)
                        convStruct.AuditDate = HPUnsignedNumToVBDate(sQDBIInt.AuditDate)
                        convStruct.AuditTime = HPUnsignedNumToVar(sQDBIInt.AuditTime, 0)
                    Case Else
                        ' Any other format name parses the text as the 100-character HP layout
                        ' into sHPInt, replacing the previous record.
                        sHPInt = sHPInt.FromString(str)
                        convStruct.DiSsn = HPStrToVBStr(sHPInt.DiSsn)
                        ' Numeric members use HPUnsignedNumToVar with a second argument of 0,
                        ' while text members go through HPStrToVBStr.
                        convStruct.Ssn0 = HPUnsignedNumToVar(sHPInt.Ssn0, 0)
                        convStruct.Ssn = HPUnsignedNumToVar(sHPInt.Ssn, 0)
                        convStruct.YrSsn = HPStrToVBStr(sHPInt.YrSsn)
                        convStruct.Dist = HPStrToVBStr(sHPInt.Dist)
                        convStruct.Ssn10 = HPUnsignedNumToVar(sHPInt.Ssn10, 0)
                        convStruct.Ssn1 = HPUnsignedNumToVar(sHPInt.Ssn1, 0)
                        convStruct.Year = HPStrToVBStr(sHPInt.Year)
                        convStruct.PositNo = HPUnsignedNumToVar(sHPInt.PositNo, 0)
                        convStruct.DiNo = HPStrToVBStr(sHPInt.DiNo)
                        convStruct.YrNo = HPStrToVBStr(sHPInt.YrNo)
                        convStruct.PositionNo = HPUnsignedNumToVar(sHPInt.PositionNo, 0)
                        convStruct.DateStart = COMPToVBDate(sHPInt.DateStart)
                        convStruct.DateEnd = COMPToVBDate(sHPInt.DateEnd)
                        convStruct.SalarySched = HPStrToVBStr(sHPInt.SalarySched)
                        convStruct.RangeOrClass = HPStrToVBStr(sHPInt.RangeOrClass)
                        convStruct.Step = HPStrToVBStr(sHPInt.Step)
                        ' Percent, TotSeniorityHrs, PayAmount and JobFte use COMP3ToVar with the
                        ' argument pairs (3,4), (5,2), (9,2) and (3,4). Their raw widths here are
                        ' 4, 4, 6 and 4 characters, against 8, 8, 12 and 8 in QDBI.
                        convStruct.Percent = COMP3ToVar(sHPInt.Percent, 3, 4)
                        convStruct.PrimePosFlag = HPStrToVBStr(sHPInt.PrimePosFlag)
                        convStruct.SeniorityFlag = HPStrToVBStr(sHPInt.SeniorityFlag)
                        convStruct.TotSeniorityHrs = COMP3ToVar(sHPInt.TotSeniorityHrs, 5, 2)
                        convStruct.PayAmount = COMP3ToVar(sHPInt.PayAmount, 9, 2)
                        convStruct.JobFte = COMP3ToVar(sHPInt.JobFte, 3, 4)
                        ' JobCode and AuditTime use COMPToVar here but HPUnsignedNumToVar in the
                        ' QDBI branch; in this layout both come from 4-character raw fields.
                        convStruct.JobCode = COMPToVar(sHPInt.JobCode, 0)
                        convStruct.ExperienceType = HPStrToVBStr(sHPInt.ExperienceType)
                        convStruct.AuditId = HPStrToVBStr(sHPInt.AuditId)
                        convStruct.AuditDate = COMPToVBDate(sHPInt.AuditDate)
                        convStruct.AuditTime = COMPToVar(sHPInt.AuditTime, 0)
                End Select
            Catch ex As Exception
                ' Failures already reported by the inner AsString or FromString are caught again
                ' here and shown and wrapped a second time, so one bad record can raise two
                ' message boxes.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>D_EMP_JOB_HIST.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try

            ' Returned by value, so the instance this was called on is not modified; only sHPInt
            ' or sQDBIInt change.
            Return convStruct

        End Function

        'string format

        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' The obj argument is not used; the text comes from this instance's own AsString for
            ' the given format.
            ObjectToString = Me.AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As IMasterfileRetriever Implements IMasterfileRetriever.StringToObject
            ' The resulting D_EMP_JOB_HIST is boxed as IMasterfileRetriever, and this instance
            ' stays as it was.
            StringToObject = Me.FromString(str, DataFormatString)
        End Function

        'end string format

    End Structure

End Class
