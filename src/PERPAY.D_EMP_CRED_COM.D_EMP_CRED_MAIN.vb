' Turns an employee credential record held in plain .NET fields into one of two fixed-width record
' layouts, chosen by a format string. "QDBI" selects the QDBI layout, and any other value,
' including Nothing, selects the HP layout. AsString copies each field into a Shared layout
' structure, padding strings to their field width and converting dates and numbers with the helper
' routines, then returns that structure's own AsString text. GetSize reports the marshalled size
' of the same Shared structures. Because both layout buffers are Shared, every instance writes
' into the same buffer, and each call reassigns the fields it maps before serializing. Every
' method reports errors in a message box and then rethrows them as ApplicationException.
Option Strict Off
Option Explicit On

Imports LorroZo.TELTANORNetBase.QSSHPNET
Imports LorroZo.TELTANORNetBase
Partial Public Class PERPAY

    Partial Public Structure D_EMP_CRED_COM
        Implements TELTANORNetBase.IMasterfileRetriever

        Partial Private Structure QDBIStruct


            ''' <summary>
            ''' Given a byte array, return the VB string you can use to
            '''      write the bytes out to a file opened as BINARY or MMF.
            ''' </summary>
            ''' <param name="byteArray">Bytes you want to write to disk.</param>
            ''' <returns>VB String representing the byte array</returns>
            ''' <remarks>Use this to share binary structures with native
            '''      C++ programs, or as an alternative to Binary file
            '''      access in VB (Both VB and COBOL are 1-based strings).
            '''      For more information, see KB article 199824:
            '''      "HOWTO: How to Write Binary Files (VB)"</remarks>
            Private Shared Function ByteArrayToString(ByVal byteArray As Byte()) As String
                Try
                    ' The fallback length is the marshalled size of sQDBIInt, so a Nothing input
                    ' gives a blank string exactly as long as that structure, not an empty string.
                    Dim sStructLen As Integer = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                    If byteArray Is Nothing Then
                        Return New String(CChar(Space(1)), sStructLen)
                    End If

                    Dim sBuilder As New System.Text.StringBuilder
                    ' Each byte becomes exactly one character through Chr, so the result has one
                    ' character per input byte, and an empty array gives an empty string. Chr maps
                    ' 0-127 as ASCII and sends 128-255 through the current ANSI code page.
                    For Each byteVal As Byte In byteArray
                        sBuilder.Append(Chr(byteVal))
                    Next
                    Return sBuilder.ToString

                Catch excpt As Exception

                    ' MsgBox blocks until the user dismisses it, so the rethrow below runs only
                    ' after that.
                    MsgBox("Error in ByteArrayToString.  " & _
                                  "Class>PERPAY and structure>D_EMP_CRED_COM.  " & _
                                  "message>" & excpt.Message.ToString & _
                                  "<stacktrace>" & excpt.StackTrace.ToString)

                    ' Only the text of the original exception survives. It is not attached as
                    ' InnerException, so callers see ApplicationException whatever the real
                    ' failure type was.
                    Throw New ApplicationException("Error in ByteArrayToString.  " & _
                                  "Class>PERPAY and structure>D_EMP_CRED_COM.  " & _
                                  "message>" & excpt.Message.ToString & _
                                  "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

            Private Shared Function StringToByteArray(ByVal str As String) As Byte()
                Try
                    ' UnicodeEncoding writes UTF-16 little-endian with two bytes per character and
                    ' no byte-order mark. For example "AB" gives the four bytes 65, 0, 66, 0,
                    ' twice the count that ByteArrayToString reads back as characters.
                    Dim ueEncod As New System.Text.UnicodeEncoding
                    ' A Nothing str makes GetBytes throw ArgumentNullException, which the Catch
                    ' turns into the message box plus ApplicationException.
                    Return ueEncod.GetBytes(str)

                Catch excpt As Exception

                    MsgBox("Error in StringToByteArray.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_COM.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)

                    Throw New ApplicationException("Error in StringToByteArray.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_COM.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)
                End Try
            End Function

        End Structure

    End Structure


    Partial Public Structure D_EMP_CRED_MAIN
        Implements TELTANORNetBase.IMasterfileRetriever


        ''' <summary>
        ''' Tag and ExtraData are set only by the Sub New(dummy) constructor. A default instance of
        ''' this structure, from Dim without arguments, leaves both Nothing.
        ''' </summary>
        Public Tag As Object

        Public ExtraData As System.Collections.Generic.Dictionary(Of String, Object)

        Public IsDirty As Boolean

        'The 4 KEYS
        Public EcrmDiSsn As String    'CODE TYPE=ALPHA DUAL SSN
        ''' <summary>
        ''' EcrmSsn0 is written only by the HP layout, with width 1. The QDBI branch of AsString
        ''' never reads it.
        ''' </summary>
        Public EcrmSsn0 As Int32      'CODE TYPE=REDIFINITION
        Public EcrmSsn As Int32       'REDIFINITION
        ''' <summary>
        ''' EcrmDiNo is also mapped only in the HP layout, as a 2-character field.
        ''' </summary>
        Public EcrmDiNo As String     'Key to retrieve info w/b  w/q
        'END KEYS

        Public EcrmLastName As String         ' PIC X(20)
        Public EcrmFirstName As String        ' PIC X(12)
        Public EcrmMidInit As String          ' PIC X(02)
        Public EcrmSoundex As String          ' PIC X(08)
        ''' <summary>
        ''' The DateTime fields are value types, so AsString does no null check on them. An unset
        ''' date still holds the default DateTime value and is passed to the converters as it is.
        ''' </summary>
        Public EcrmBirthDate As DateTime      ' CODE TYPE=DATE
        Public EcrmRegDate As DateTime        ' CODE TYPE=DATE
        Public EcrmOrigHireDate As DateTime   ' CODE TYPE=DATE
        Public EcrmHireDate As DateTime       ' CODE TYPE=DATE
        Public EcrmCbestDate As DateTime      ' CODE TYPE=DATE
        Public EcrmCbestStat As String        ' PIC X(02)
        Public EcrmRehireDate As DateTime     ' CODE TYPE=DATE
        Public EcrmDateRfu2 As DateTime       ' CODE TYPE=DATE
        Public EcrmDateRfu3 As DateTime       ' CODE TYPE=DATE
        Public EcrmDateRfu4 As DateTime       ' CODE TYPE=DATE
        Public EcrmAutoLoadFlag As String     ' PIC X(02)
        Public EcrmRfuFlag As String          ' PIC X(02)
        Public EcrmRfu As String           ' PIC X(50)
        Public EcrmAuditId As String       ' PIC X(08)
        Public EcrmAuditDate As DateTime   ' CODE TYPE=DATE
        ''' <summary>
        ''' EcrmAuditTime is passed to a conversion with the arguments 8 and 0 in both layouts:
        ''' VarToHPUnsignedNum for QDBI and VarToCOMP for HP.
        ''' </summary>
        Public EcrmAuditTime As Int32      ' CODE TYPE=TIME

        ''' <summary>
        ''' These Shared buffers are reused by every instance. AsString fills one with the current
        ''' record and immediately serializes it, so the result reflects only the fields assigned in
        ''' that call.
        ''' </summary>
        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct

        ''' <summary>
        ''' Create once each instance
        ''' </summary>
        ''' <param name="dummy"></param>
        ''' <remarks></remarks>
        Sub New(ByVal dummy As String)

            ' The dummy argument is not read here. A VB structure cannot declare its own
            ' parameterless Sub New, so a parameter is needed to get a constructor that creates
            ' Tag and ExtraData.
            Me.Tag = New Object()
            Me.ExtraData = New Dictionary(Of String, Object)()

        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer


            ' Like AsString, this test trims and upper-cases first. " qdbi" returns the QDBI size
            ' here, as AsString turns " qdbi" into the QDBI layout, and Nothing returns the HP
            ' size.
            If Trim(UCase(DataFormatString)) = "QDBI" Then

                Try
                    ' Marshal.SizeOf on the instance gives the unmanaged (marshalled) byte count
                    ' of the layout, which is what the serialized record length depends on.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)

                Catch excpt As Exception

                    MsgBox("Error in GetSizeQDBI.  " & _
                           "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                           "message>" & excpt.Message.ToString & _
                           "<stacktrace>" & excpt.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeQDBI.  " & _
                           "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                           "message>" & excpt.Message.ToString & _
                           "<stacktrace>" & excpt.StackTrace.ToString)

                End Try
            Else
                Try
                    ' Every value other than "QDBI" lands here, including an empty string and any
                    ' unknown format name, so those get the HP layout size.
                    GetSize = System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch excpt As Exception

                    MsgBox("Error in GetSizeMPE.  " & _
                           "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                           "message>" & excpt.Message.ToString & _
                           "<stacktrace>" & excpt.StackTrace.ToString)

                    Throw New ApplicationException("Error in GetSizeMPE.  " & _
                           "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                           "message>" & excpt.Message.ToString & _
                           "<stacktrace>" & excpt.StackTrace.ToString)

                End Try

            End If

        End Function


        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString


            ' The format is trimmed and upper-cased before matching, so " qdbi " picks QDBI.
            ' Nothing or any other text falls to Case Else and produces the HP layout.
            Select Case Trim(UCase(DataFormatString))

                Case "QDBI"

                    Try
                        With sQDBIInt


                            If Not EcrmDiSsn Is Nothing Then
                                ' In the QDBI layout the dual-SSN field is 3 wide and goes through
                                ' InflateString with "0" and False. In the HP layout below it is 2
                                ' wide and goes through VBStrToHPStr.
                                .EcrmDiSsn = QSSHPNET.InflateString(EcrmDiSsn.PadRight(3), 3, "0", False)

                            Else
                                .EcrmDiSsn = QSSHPNET.InflateString(Space(3), 3, "0", False)
                            End If


                            ' Only EcrmSsn is mapped in the QDBI layout, with arguments 9 and 0.
                            ' EcrmSsn0 and EcrmDiNo have no counterpart in this branch.
                            .EcrmSsn = VarToHPUnsignedNum(EcrmSsn, 9, 0)


                            If Not EcrmLastName Is Nothing Then
                                ' PadRight only pads; it never truncates. For example "SMITH"
                                ' becomes SMITH followed by 15 spaces, while a 25-character name
                                ' is passed whole to VBStrToHPStr with width 20. A Nothing name
                                ' becomes 20 spaces.
                                .EcrmLastName = VBStrToHPStr(EcrmLastName.PadRight(20), 20)

                            Else
                                .EcrmLastName = VBStrToHPStr(Space(20), 20)
                            End If

                            If Not EcrmFirstName Is Nothing Then
                                .EcrmFirstName = VBStrToHPStr(EcrmFirstName.PadRight(12), 12)

                            Else
                                .EcrmFirstName = VBStrToHPStr(Space(12), 12)
                            End If

                            If Not EcrmMidInit Is Nothing Then
                                .EcrmMidInit = VBStrToHPStr(EcrmMidInit.PadRight(2), 2)

                            Else
                                .EcrmMidInit = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmSoundex Is Nothing Then
                                .EcrmSoundex = VBStrToHPStr(EcrmSoundex.PadRight(8), 8)

                            Else
                                .EcrmSoundex = VBStrToHPStr(Space(8), 8)
                            End If

                            ' QDBI dates are converted with VBDateToHPUnsignedNum, while the HP
                            ' branch uses VBDateToCOMP for the same fields.
                            .EcrmBirthDate = VBDateToHPUnsignedNum(EcrmBirthDate)
                            .EcrmRegDate = VBDateToHPUnsignedNum(EcrmRegDate)
                            .EcrmOrigHireDate = VBDateToHPUnsignedNum(EcrmOrigHireDate)
                            .EcrmHireDate = VBDateToHPUnsignedNum(EcrmHireDate)
                            .EcrmCbestDate = VBDateToHPUnsignedNum(EcrmCbestDate)


                            If Not EcrmCbestStat Is Nothing Then
                                .EcrmCbestStat = VBStrToHPStr(EcrmCbestStat.PadRight(2), 2)

                            Else
                                .EcrmCbestStat = VBStrToHPStr(Space(2), 2)
                            End If

                            .EcrmRehireDate = VBDateToHPUnsignedNum(EcrmRehireDate)
                            .EcrmDateRfu2 = VBDateToHPUnsignedNum(EcrmDateRfu2)
                            .EcrmDateRfu3 = VBDateToHPUnsignedNum(EcrmDateRfu3)
                            .EcrmDateRfu4 = VBDateToHPUnsignedNum(EcrmDateRfu4)


                            If Not EcrmAutoLoadFlag Is Nothing Then
                                .EcrmAutoLoadFlag = VBStrToHPStr(EcrmAutoLoadFlag.PadRight(2), 2)

                            Else
                                .EcrmAutoLoadFlag = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmRfuFlag Is Nothing Then
                                .EcrmRfuFlag = VBStrToHPStr(EcrmRfuFlag.PadRight(2), 2)

                            Else
                                .EcrmRfuFlag = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmRfu Is Nothing Then
                                .EcrmRfu = VBStrToHPStr(EcrmRfu.PadRight(50), 50)

                            Else
                                .EcrmRfu = VBStrToHPStr(Space(50), 50)
                            End If

                            If Not EcrmAuditId Is Nothing Then
                                ' The audit id is padded to 8 here. The HP branch pads the same
                                ' field to 4.
                                .EcrmAuditId = VBStrToHPStr(EcrmAuditId.PadRight(8), 8)

                            Else
                                .EcrmAuditId = VBStrToHPStr(Space(8), 8)
                            End If

                            .EcrmAuditDate = VBDateToHPUnsignedNum(EcrmAuditDate)
                            ' The audit time uses VarToHPUnsignedNum in the QDBI branch, against
                            ' VarToCOMP in HP.
                            .EcrmAuditTime = VarToHPUnsignedNum(EcrmAuditTime, 8, 0)

                        End With

                        ' The result comes from the shared buffer's own AsString after all
                        ' assignments in the With block, so field order and widths in the text are
                        ' set by QDBIStruct, not by this method.
                        AsString = sQDBIInt.AsString()


                    Catch excpt As Exception

                        ' The QDBI and HP branches each catch their own errors with the same
                        ' message text, so the text alone does not show which layout failed.
                        MsgBox("Error in public AsString.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)

                        Throw New ApplicationException("Error in public AsString.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)

                    End Try

                Case Else

                    Try
                        With sHPInt


                            If Not EcrmDiSsn Is Nothing Then
                                ' For HP the dual-SSN value is padded to 2 characters. A Nothing
                                ' value becomes 2 spaces.
                                .EcrmDiSsn = VBStrToHPStr(EcrmDiSsn.PadRight(2), 2)

                            Else
                                .EcrmDiSsn = VBStrToHPStr(Space(2), 2)
                            End If


                            'Redifinition
                            .EcrmSsn0 = VarToHPUnsignedNum(EcrmSsn0, 1, 0)
                            ' The HP layout carries both parts of the SSN key: EcrmSsn0 with width
                            ' 1 on the line above and EcrmSsn with width 9 here, each with 0 as
                            ' the last argument.
                            .EcrmSsn = VarToHPUnsignedNum(EcrmSsn, 9, 0)

                            If Not EcrmDiNo Is Nothing Then
                                ' EcrmDiNo exists only in this layout and is padded to 2
                                ' characters like EcrmDiSsn.
                                .EcrmDiNo = VBStrToHPStr(EcrmDiNo.PadRight(2), 2)

                            Else
                                .EcrmDiNo = VBStrToHPStr(Space(2), 2)
                            End If


                            If Not EcrmLastName Is Nothing Then
                                .EcrmLastName = VBStrToHPStr(EcrmLastName.PadRight(20), 20)

                            Else
                                .EcrmLastName = VBStrToHPStr(Space(20), 20)
                            End If

                            If Not EcrmFirstName Is Nothing Then
                                .EcrmFirstName = VBStrToHPStr(EcrmFirstName.PadRight(12), 12)

                            Else
                                .EcrmFirstName = VBStrToHPStr(Space(12), 12)
                            End If

                            If Not EcrmMidInit Is Nothing Then
                                .EcrmMidInit = VBStrToHPStr(EcrmMidInit.PadRight(2), 2)

                            Else
                                .EcrmMidInit = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmSoundex Is Nothing Then
                                .EcrmSoundex = VBStrToHPStr(EcrmSoundex.PadRight(8), 8)

                            Else
                                .EcrmSoundex = VBStrToHPStr(Space(8), 8)
                            End If

                            ' HP dates go through VBDateToCOMP. Unset dates still hold the default
                            ' DateTime value and are converted like any other.
                            .EcrmBirthDate = VBDateToCOMP(EcrmBirthDate)
                            .EcrmRegDate = VBDateToCOMP(EcrmRegDate)
                            .EcrmOrigHireDate = VBDateToCOMP(EcrmOrigHireDate)
                            .EcrmHireDate = VBDateToCOMP(EcrmHireDate)
                            .EcrmCbestDate = VBDateToCOMP(EcrmCbestDate)


                            If Not EcrmCbestStat Is Nothing Then
                                .EcrmCbestStat = VBStrToHPStr(EcrmCbestStat.PadRight(2), 2)

                            Else
                                .EcrmCbestStat = VBStrToHPStr(Space(2), 2)
                            End If

                            .EcrmRehireDate = VBDateToCOMP(EcrmRehireDate)
                            .EcrmDateRfu2 = VBDateToCOMP(EcrmDateRfu2)
                            .EcrmDateRfu3 = VBDateToCOMP(EcrmDateRfu3)
                            .EcrmDateRfu4 = VBDateToCOMP(EcrmDateRfu4)


                            If Not EcrmAutoLoadFlag Is Nothing Then
                                .EcrmAutoLoadFlag = VBStrToHPStr(EcrmAutoLoadFlag.PadRight(2), 2)

                            Else
                                .EcrmAutoLoadFlag = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmRfuFlag Is Nothing Then
                                .EcrmRfuFlag = VBStrToHPStr(EcrmRfuFlag.PadRight(2), 2)

                            Else
                                .EcrmRfuFlag = VBStrToHPStr(Space(2), 2)
                            End If

                            If Not EcrmRfu Is Nothing Then
                                .EcrmRfu = VBStrToHPStr(EcrmRfu.PadRight(50), 50)

                            Else
                                .EcrmRfu = VBStrToHPStr(Space(50), 50)
                            End If

                            If Not EcrmAuditId Is Nothing Then
                                ' Width 4 here. For example "AB" becomes "AB" followed by 2
                                ' spaces, while an 8-character id that fits the QDBI field is
                                ' passed whole because PadRight does not shorten it.
                                .EcrmAuditId = VBStrToHPStr(EcrmAuditId.PadRight(4), 4)

                            Else
                                .EcrmAuditId = VBStrToHPStr(Space(4), 4)
                            End If

                            .EcrmAuditDate = VBDateToCOMP(EcrmAuditDate)
                            ' VarToCOMP takes the same 8 and 0 arguments that the QDBI branch
                            ' gives VarToHPUnsignedNum.
                            .EcrmAuditTime = VarToCOMP(EcrmAuditTime, 8, 0)

                        End With

                        ' The returned text is built by HPStruct's AsString from the buffer just
                        ' filled. GetSize with a non-QDBI format reports the marshalled size of
                        ' this same structure.
                        AsString = sHPInt.AsString()


                    Catch excpt As Exception

                        MsgBox("Error in public AsString.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)

                        ' As in the other handlers, only the message and stack trace text are kept
                        ' in the new ApplicationException.
                        Throw New ApplicationException("Error in public AsString.  " & _
                               "Class>PERPAY and structure>D_EMP_CRED_MAIN.  " & _
                               "message>" & excpt.Message.ToString & _
                               "<stacktrace>" & excpt.StackTrace.ToString)

                    End Try

            End Select

        End Function

    End Structure


End Class
