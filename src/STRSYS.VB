Imports System.Runtime.InteropServices
Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS

    '*****************************************************************************
    'PURPOSE: TO HOLD  ASSOCIATED INFO FOR AN ADJUSTMENT-PRICE CHANGE DATE, ADJ QTY,
    '         AMT AND DESCRIPTION
    '*****************************************************************************
    <StructLayout(LayoutKind.Sequential, Pack:=2, charset:=CharSet.Unicode)> _
    Partial Public Structure ADJUSTMENT
        Implements LorroZo.TELTANORNetBase.IMasterfileRetriever

        '' DATA STRUCTURE MODIFICATION: CHANGE THESE STRUCTURES ONLY IF YOU NEED TO ADD A NEW FUNCTION

        Public Tag As System.Object
        Public ExtraData As Dictionary(Of String, Object)
        Public IsDirty As Boolean


        ' TELTANOR FIELDS

        Dim SkDiNo As String
        Dim SkWhNo As String
        Dim SkYrNo As String
        Dim SkNo As String

        Dim DiNo As String
        Dim WhNo As String
        Dim YrNo As String
        Public AdjQty As Double
        Public AdjValue As Double
        Public DateStamp As Date                      'LAST MAINTENANCE DATE
        Public DateAdded As Date                      'DATE HARDCOPY DATAFILE ADDED
        Public OprIdAdd As String
        Public TimeStamp As Integer
        <ArraySize(2)> Public AdjDescription() As String
        Public OffsetWh As String
        'Increased the Source Property Length from 1 to 2  
        Public Source As String
        '***********************************************************
        'LordaVo - Buffering of Adjustments Weekly
        Public TfrToNew As String
        Public Filler As String
        'Date - 02/28/12 - Check for QHS Source
        '***********************************************************

        Private Shared sHPInt As HPStruct = New HPStruct
        Private Shared sQDBIInt As QDBIStruct = New QDBIStruct


        '' ANY CHANGES TO THE DATA STRUCTURE MUST BE ADDED TO CORRESPONDING NET VB FILE (THE METHODS ASSOCIATED
        '' WITH TYPE NETBASE.IMASTERFILERETRIEVER) AND ALSO TO THE VB7 PLUG-IN FILE (THE METHODS PART
        '' DECLARED AS PARTIAL).

        Public Sub New(ByVal dummy As String)
            ''THIS WAS DONE SO THAT CONSTRUCTED OR UNINITIALIZED VALUES DO NOT HAVE 'NOTHING' VALUES
            ''THIS ALSO ISOLATES THE APP PROGRAMMER FROM RUNTIME ERRORS
            Tag = New Object
            ExtraData = New Dictionary(Of String, Object)
            ReDim AdjDescription(2)
        End Sub

        Public Shared Function GetSize(ByVal DataFormatString As String) As Integer
            If Trim(UCase(DataFormatString)) = "QDBI" Then
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sQDBIInt)
                Catch expGetSizeQDBI As Exception
                    MsgBox("Error in GetSizeQDBI.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expGetSizeQDBI.Message.ToString + "<stacktrace>" + expGetSizeQDBI.StackTrace.ToString)
                    Throw New ApplicationException(("Error in GetSizeQDBI.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expGetSizeQDBI.Message.ToString + "<stacktrace>" + expGetSizeQDBI.StackTrace.ToString))
                End Try
            Else
                Try
                    Return System.Runtime.InteropServices.Marshal.SizeOf(sHPInt)
                Catch expGetSizeMPE As Exception
                    MsgBox("Error in GetSizeMPE.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expGetSizeMPE.Message.ToString + "<stacktrace>" + expGetSizeMPE.StackTrace.ToString)
                    Throw New ApplicationException(("Error in GetSizeMPE.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expGetSizeMPE.Message.ToString + "<stacktrace>" + expGetSizeMPE.StackTrace.ToString))
                End Try
            End If
        End Function

        Public Function AsString(ByVal DataFormatString As String) As String Implements LorroZo.TELTANORNetBase.IMasterfileRetriever.AsString

            Dim formatString As String = Trim(UCase(DataFormatString))

            If formatString = "QDBI" Then
                Try

                    With ADJUSTMENT.sQDBIInt
                        If Not SkDiNo Is Nothing Then
                            .SkDiNo = QSSHPNET.InflateString(SkDiNo.PadRight(3), 3, "0", False).ToCharArray
                        Else
                            .SkDiNo = QSSHPNET.InflateString(Space(3), 3, "0", False).ToCharArray
                        End If
                        If Not SkWhNo Is Nothing Then
                            .SkWhNo = QSSHPNET.VBStrToHPStr(SkWhNo.PadRight(2), 2)
                        Else
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkYrNo Is Nothing Then
                            .SkYrNo = QSSHPNET.VBStrToQDBIYear(SkYrNo.PadRight(4), "XXXX")
                        Else
                            .SkYrNo = QSSHPNET.VBStrToQDBIYear(Space(4), "XXXX")
                        End If
                        If Not SkNo Is Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If
                        .AdjQty = QSSHPNET.VarToQDBISignedNum(AdjQty, 9, 2)
                        .AdjValue = QSSHPNET.VarToQDBISignedNum(AdjValue, 9, 2)
                        .DateStamp = QSSHPNET.VBDateToHPUnsignedNum(DateStamp)
                        .DateAdded = QSSHPNET.VBDateToHPUnsignedNum(DateAdded)
                        If Not OprIdAdd Is Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(8), 8)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(8), 8)
                        End If
                        .TimeStamp = QSSHPNET.VarToHPUnsignedNum(TimeStamp, 8, 0)
                        If Not AdjDescription(0) Is Nothing Then
                            .AdjDescription_1 = QSSHPNET.VBStrToHPStr(AdjDescription(0).PadRight(60), 60)
                        Else
                            .AdjDescription_1 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not AdjDescription(1) Is Nothing Then
                            .AdjDescription_2 = QSSHPNET.VBStrToHPStr(AdjDescription(1).PadRight(60), 60)
                        Else
                            .AdjDescription_2 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not AdjDescription(2) Is Nothing Then
                            .AdjDescription_3 = QSSHPNET.VBStrToHPStr(AdjDescription(2).PadRight(60), 60)
                        Else
                            .AdjDescription_3 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not OffsetWh Is Nothing Then
                            .OffsetWh = QSSHPNET.VBStrToHPStr(OffsetWh.PadRight(2), 2)
                        Else
                            .OffsetWh = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'Check for QHS Source - 02/28/12
                        'Increasing Source Length from 1 to 2 - 07/30/2012
                        If Not Source Is Nothing Then
                            .Source = QSSHPNET.VBStrToHPStr(Source.PadRight(2), 2)
                        Else
                            .Source = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'LordaVo - Buffering of Adjustments Weekly
                        If Not TfrToNew Is Nothing Then
                            .TfrToNew = QSSHPNET.VBStrToHPStr(TfrToNew.PadRight(1), 1)
                        Else
                            .TfrToNew = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If

                        Return sQDBIInt.AsString
                    End With
                Catch expAsStringQDBI As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expAsStringQDBI.Message.ToString + "<stacktrace>" + expAsStringQDBI.StackTrace.ToString)
                    Throw New ApplicationException(("Error in public AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expAsStringQDBI.Message.ToString + "<stacktrace>" + expAsStringQDBI.StackTrace.ToString))
                End Try

            Else


                ''FROM THIS POINT ON DATAFORMATSTRING MUST BE IN MPE FORMAT


                Try
                    With ADJUSTMENT.sHPInt

                        If Not SkDiNo Is Nothing Then
                            .SkDiNo = QSSHPNET.VBStrToHPStr(SkDiNo.PadRight(2), 2)
                        Else
                            .SkDiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkWhNo Is Nothing Then
                            .SkWhNo = QSSHPNET.VBStrToHPStr(SkWhNo.PadRight(2), 2)
                        Else
                            .SkWhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkYrNo Is Nothing Then
                            .SkYrNo = QSSHPNET.VBStrToHPStr(SkYrNo.PadRight(2), 2)
                        Else
                            .SkYrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not SkNo Is Nothing Then
                            .SkNo = QSSHPNET.VBStrToHPStr(SkNo.PadRight(6), 6)
                        Else
                            .SkNo = QSSHPNET.VBStrToHPStr(Space(6), 6)
                        End If

                        If Not DiNo Is Nothing Then
                            .DiNo = QSSHPNET.VBStrToHPStr(DiNo.PadRight(2), 2)
                        Else
                            .DiNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not WhNo Is Nothing Then
                            .WhNo = QSSHPNET.VBStrToHPStr(WhNo.PadRight(2), 2)
                        Else
                            .WhNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        If Not YrNo Is Nothing Then
                            .YrNo = QSSHPNET.VBStrToHPStr(YrNo.PadRight(2), 2)
                        Else
                            .YrNo = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If

                        .AdjQty = QSSHPNET.VarToCOMP(AdjQty, 9, 0)
                        .AdjValue = QSSHPNET.VarToCOMP3(AdjValue, 9, 2)
                        .DateStamp = QSSHPNET.VBDateToCOMP(DateStamp)
                        .DateAdded = QSSHPNET.VBDateToCOMP(DateAdded)
                        If Not OprIdAdd Is Nothing Then
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(OprIdAdd.PadRight(4), 4)
                        Else
                            .OprIdAdd = QSSHPNET.VBStrToHPStr(Space(4), 4)
                        End If
                        .TimeStamp = QSSHPNET.VarToCOMP(TimeStamp, 8, 0)
                        If Not AdjDescription(0) Is Nothing Then
                            .AdjDescription_1 = QSSHPNET.VBStrToHPStr(AdjDescription(0).PadRight(60), 60)
                        Else
                            .AdjDescription_1 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not AdjDescription(1) Is Nothing Then
                            .AdjDescription_2 = QSSHPNET.VBStrToHPStr(AdjDescription(1).PadRight(60), 60)
                        Else
                            .AdjDescription_2 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not AdjDescription(2) Is Nothing Then
                            .AdjDescription_3 = QSSHPNET.VBStrToHPStr(AdjDescription(2).PadRight(60), 60)
                        Else
                            .AdjDescription_3 = QSSHPNET.VBStrToHPStr(Space(60), 60)
                        End If
                        If Not OffsetWh Is Nothing Then
                            .OffsetWh = QSSHPNET.VBStrToHPStr(OffsetWh.PadRight(2), 2)
                        Else
                            .OffsetWh = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        'Check for QHS Source - 02/28/12
                        'Increasing Source Length from 1 to 2 - 07/30/2012
                        If Not Source Is Nothing Then
                            .Source = QSSHPNET.VBStrToHPStr(Source.PadRight(2), 2)
                        Else
                            .Source = QSSHPNET.VBStrToHPStr(Space(2), 2)
                        End If
                        ' LordaVo - Buffering of Adjustments Weekly
                        If Not TfrToNew Is Nothing Then
                            .TfrToNew = QSSHPNET.VBStrToHPStr(TfrToNew.PadRight(1), 1)
                        Else
                            .TfrToNew = QSSHPNET.VBStrToHPStr(Space(1), 1)
                        End If
                        If Not Filler Is Nothing Then
                            .Filler = QSSHPNET.VBStrToHPStr(Filler.PadRight(39), 39)
                        Else
                            .Filler = QSSHPNET.VBStrToHPStr(Space(39), 39)
                        End If
                        Return sHPInt.AsString
                    End With
                Catch expAsStringMPE As Exception
                    MsgBox("Error in public AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expAsStringMPE.Message.ToString + "<stacktrace>" + expAsStringMPE.StackTrace.ToString)
                    Throw New ApplicationException(("Error in public AsString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expAsStringMPE.Message.ToString + "<stacktrace>" + expAsStringMPE.StackTrace.ToString))
                End Try
            End If

        End Function

        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As ADJUSTMENT

            Try
                Dim strReturn As ADJUSTMENT = New ADJUSTMENT(Nothing)

                Dim formatString As String = Trim(UCase(DataFormatString))

                If formatString = "QDBI" Then

                    sQDBIInt = sQDBIInt.FromString(str)

                    strReturn.SkDiNo = QSSHPNET.DeflateString(New String(sQDBIInt.SkDiNo), 2, "0", True)
                    strReturn.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkWhNo))
                    strReturn.SkYrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.SkYrNo), "XX")
                    strReturn.SkNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkNo))
                    strReturn.DiNo = QSSHPNET.DeflateString(New String(sQDBIInt.SkDiNo), 2, "0", True)
                    strReturn.WhNo = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.SkWhNo))
                    strReturn.YrNo = QSSHPNET.QDBIYearToVBStr(New String(sQDBIInt.SkYrNo), "XX")
                    strReturn.AdjQty = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdjQty), 2)
                    strReturn.AdjValue = QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.AdjValue), 2)
                    strReturn.DateStamp = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateStamp))
                    strReturn.DateAdded = QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                    strReturn.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                    strReturn.TimeStamp = QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                    strReturn.AdjDescription(0) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdjDescription_1))
                    strReturn.AdjDescription(1) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdjDescription_2))
                    strReturn.AdjDescription(2) = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.AdjDescription_3))
                    strReturn.OffsetWh = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.OffsetWh))
                    strReturn.Source = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.Source))
                    strReturn.TfrToNew = QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TfrToNew))
                Else
                    sHPInt = sHPInt.FromString(str)

                    strReturn.SkDiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkDiNo))
                    strReturn.SkWhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkWhNo))
                    strReturn.SkYrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkYrNo))
                    strReturn.SkNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.SkNo))
                    strReturn.DiNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.DiNo))
                    strReturn.WhNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.WhNo))
                    strReturn.YrNo = QSSHPNET.HPStrToVBStr(New String(sHPInt.YrNo))
                    strReturn.AdjQty = QSSHPNET.COMPToVar(New String(sHPInt.AdjQty), 0)
                    strReturn.AdjValue = QSSHPNET.COMP3ToVar(New String(sHPInt.AdjValue), 9, 2)
                    strReturn.DateStamp = QSSHPNET.COMPToVBDate(New String(sHPInt.DateStamp))
                    strReturn.DateAdded = QSSHPNET.COMPToVBDate(New String(sHPInt.DateAdded))
                    strReturn.OprIdAdd = QSSHPNET.HPStrToVBStr(New String(sHPInt.OprIdAdd))
                    strReturn.TimeStamp = QSSHPNET.COMPToVar(New String(sHPInt.TimeStamp), 0)
                    strReturn.AdjDescription(0) = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdjDescription_1))
                    strReturn.AdjDescription(1) = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdjDescription_2))
                    strReturn.AdjDescription(2) = QSSHPNET.HPStrToVBStr(New String(sHPInt.AdjDescription_3))
                    strReturn.OffsetWh = QSSHPNET.HPStrToVBStr(New String(sHPInt.OffsetWh))
                    strReturn.Source = QSSHPNET.HPStrToVBStr(New String(sHPInt.Source))
                    strReturn.TfrToNew = QSSHPNET.HPStrToVBStr(New String(sHPInt.TfrToNew))
                    strReturn.Filler = QSSHPNET.HPStrToVBStr(New String(sHPInt.Filler))
                End If
                Return strReturn
            Catch expFromString As Exception
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expFromString.Message.ToString + "<stacktrace>" + expFromString.StackTrace.ToString)
                Throw New ApplicationException(("Error in Public FromString.  Class>STRSYS and structure>ADJUSTMENT.  message>" + expFromString.Message.ToString + "<stacktrace>" + expFromString.StackTrace.ToString))
            End Try

        End Function

        Public Function ObjectToString(ByVal obj As TELTANORNetBase.IMasterfileRetriever, ByVal DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        Public Function StringToObject(ByVal str As String, ByVal DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function

    End Structure        'ADJUSTMENT

End Class            'STRSYS
