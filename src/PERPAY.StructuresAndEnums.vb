' Parses a fixed-layout record string into a TXILIMRF value, choosing one of two field layouts by
' a format name, and exposes that parsing and the reverse formatting through the
' IMasterfileRetriever interface. FromString first parses the raw text into either sQDBIInt or
' sHPInt, then converts each field of that intermediate into the public fields of a new TXILIMRF
' using TELTANORNetBase.QSSHPNET helpers. StringToObject delegates to FromString and
' ObjectToString delegates to AsString, so both interface methods share the same DataFormatString
' convention. Parsing writes the intermediate field on the instance it is called on, so afterwards
' that instance holds the last raw record parsed in the chosen format.
Option Explicit On
Partial Public Class PERPAY

    'structures and enums
    Partial Public Structure TXILIMRF
        Implements TELTANORNetBase.IMasterfileRetriever

        'functions
        Public Function FromString(str As String, DataFormatString As String) As TXILIMRF
            ' The Try covers the whole parse, so a failure in any single field conversion abandons
            ' the entire record and no partly filled value is returned.
            Try
                ' A new value is built rather than filling Me, so the caller gets a separate
                ' record and only the intermediate field on Me changes. Each array indexed 0 to 5
                ' below must have at least six elements on this new value, or the indexing throws
                ' and ends in the Catch.
                Dim localTXILIMRF As New TXILIMRF(Nothing)
                ' Upper-casing and trimming first make the match insensitive to case and to
                ' surrounding spaces, so " qdbi" and "QDBI " both select the QDBI layout. Any
                ' other text falls to Case Else, so a misspelled format name is parsed with the
                ' other layout instead of being rejected.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Reassigns sQDBIInt on Me with the parsed raw fields. Each later line
                        ' reads one of its fields and wraps it in New String to turn its
                        ' characters into a String before conversion.
                        sQDBIInt = sQDBIInt.FromString(str)
                        ' In this layout the two dates go through HPUnsignedNumToVBDate, whereas
                        ' Case Else reads the same two fields with COMPToVBDate.
                        localTXILIMRF.TxilimrfEffDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxilimrfEffDate))
                        localTXILIMRF.TxilimrfAuditDate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVBDate(New String(sQDBIInt.TxilimrfAuditDate))
                        ' Text fields use HPStrToVBStr in both branches, so AuditId, Comment,
                        ' Comment02, PayCode and Ts convert the same way whichever format is
                        ' chosen.
                        localTXILIMRF.TxilimrfAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfAuditId))
                        localTXILIMRF.TxilimrfComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfComment))
                        ' In this branch the rates (EeRate, SurvBenRate, ErRate, EmpeRate,
                        ' EmprRate) use the unsigned converter, while EeDeduct, EeMin, EeMinFactor
                        ' and the factor arrays use QDBISignedNumToVar.
                        localTXILIMRF.TxilimrfEeRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEeRate), 6)
                        localTXILIMRF.TxilimrfEeDeduct = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEeDeduct), 2))
                        localTXILIMRF.TxilimrfEeMin = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEeMin), 5)
                        localTXILIMRF.TxilimrfEeMinFactor = Convert.ToDouble(TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEeMinFactor), 2))
                        localTXILIMRF.TxilimrfSurvBenRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfSurvBenRate), 6)
                        localTXILIMRF.TxilimrfErRate = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfErRate), 6)
                        localTXILIMRF.TxilimrfComment02 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfComment02))
                        ' The numbered raw fields _1 to _6 map to array slots 0 to 5, so PayCode_1
                        ' lands in TxilimrfPayCode(0). The same one-off shift applies to Ts,
                        ' EmpeRate, EmpeFactor, EmprRate and EmprFactor below.
                        localTXILIMRF.TxilimrfPayCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_1))
                        localTXILIMRF.TxilimrfPayCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_2))
                        localTXILIMRF.TxilimrfPayCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_3))
                        localTXILIMRF.TxilimrfPayCode(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_4))
                        localTXILIMRF.TxilimrfPayCode(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_5))
                        localTXILIMRF.TxilimrfPayCode(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfPayCode_6))
                        localTXILIMRF.TxilimrfTs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_1))
                        localTXILIMRF.TxilimrfTs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_2))
                        localTXILIMRF.TxilimrfTs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_3))
                        localTXILIMRF.TxilimrfTs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_4))
                        localTXILIMRF.TxilimrfTs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_5))
                        localTXILIMRF.TxilimrfTs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sQDBIInt.TxilimrfTs_6))
                        localTXILIMRF.TxilimrfEmpeRate(0) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_1), 6)
                        localTXILIMRF.TxilimrfEmpeRate(1) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_2), 6)
                        localTXILIMRF.TxilimrfEmpeRate(2) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_3), 6)
                        localTXILIMRF.TxilimrfEmpeRate(3) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_4), 6)
                        localTXILIMRF.TxilimrfEmpeRate(4) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_5), 6)
                        localTXILIMRF.TxilimrfEmpeRate(5) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmpeRate_6), 6)
                        ' Factors are read through QDBISignedNumToVar with the same trailing
                        ' argument 6 as the matching rates above, which use the unsigned converter
                        ' instead.
                        localTXILIMRF.TxilimrfEmpeFactor(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_1), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_2), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_3), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_4), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(4) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_5), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(5) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmpeFactor_6), 6)
                        localTXILIMRF.TxilimrfEmprRate(0) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_1), 6)
                        localTXILIMRF.TxilimrfEmprRate(1) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_2), 6)
                        localTXILIMRF.TxilimrfEmprRate(2) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_3), 6)
                        localTXILIMRF.TxilimrfEmprRate(3) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_4), 6)
                        localTXILIMRF.TxilimrfEmprRate(4) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_5), 6)
                        localTXILIMRF.TxilimrfEmprRate(5) = TELTANORNetBase.QSSHPNET.HPUnsignedNumToVar(New String(sQDBIInt.TxilimrfEmprRate_6), 6)
                        localTXILIMRF.TxilimrfEmprFactor(0) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_1), 6)
                        localTXILIMRF.TxilimrfEmprFactor(1) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_2), 6)
                        localTXILIMRF.TxilimrfEmprFactor(2) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_3), 6)
                        localTXILIMRF.TxilimrfEmprFactor(3) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_4), 6)
                        localTXILIMRF.TxilimrfEmprFactor(4) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_5), 6)
                        localTXILIMRF.TxilimrfEmprFactor(5) = TELTANORNetBase.QSSHPNET.QDBISignedNumToVar(New String(sQDBIInt.TxilimrfEmprFactor_6), 6)
                    Case Else
                        ' This Case Else path reassigns sHPInt on Me and leaves sQDBIInt as it
                        ' was, so after a call only the intermediate for the chosen format
                        ' reflects this input.
                        sHPInt = sHPInt.FromString(str)
                        localTXILIMRF.TxilimrfEffDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxilimrfEffDate))
                        localTXILIMRF.TxilimrfAuditDate = TELTANORNetBase.QSSHPNET.COMPToVBDate(New String(sHPInt.TxilimrfAuditDate))
                        localTXILIMRF.TxilimrfAuditId = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfAuditId))
                        localTXILIMRF.TxilimrfComment = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfComment))
                        ' In this branch the rates and, unlike the QDBI branch, the Empe and Empr
                        ' factors all go through COMPToVar. EeDeduct, EeMin and EeMinFactor use
                        ' COMP3ToVar instead.
                        localTXILIMRF.TxilimrfEeRate = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEeRate), 6)
                        ' COMP3ToVar takes two numeric arguments where the QDBI branch passes one.
                        ' The last argument here equals the one the QDBI branch passes for the
                        ' same field: EeDeduct and EeMinFactor get (5, 2) here and 2 there, and
                        ' EeMin gets (1, 5) here and 5 there.
                        localTXILIMRF.TxilimrfEeDeduct = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.TxilimrfEeDeduct), 5, 2)
                        localTXILIMRF.TxilimrfEeMin = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.TxilimrfEeMin), 1, 5)
                        localTXILIMRF.TxilimrfEeMinFactor = TELTANORNetBase.QSSHPNET.COMP3ToVar(New String(sHPInt.TxilimrfEeMinFactor), 5, 2)
                        localTXILIMRF.TxilimrfSurvBenRate = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfSurvBenRate), 6)
                        localTXILIMRF.TxilimrfErRate = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfErRate), 6)
                        localTXILIMRF.TxilimrfComment02 = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfComment02))
                        localTXILIMRF.TxilimrfPayCode(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_1))
                        localTXILIMRF.TxilimrfPayCode(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_2))
                        localTXILIMRF.TxilimrfPayCode(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_3))
                        localTXILIMRF.TxilimrfPayCode(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_4))
                        localTXILIMRF.TxilimrfPayCode(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_5))
                        localTXILIMRF.TxilimrfPayCode(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfPayCode_6))
                        localTXILIMRF.TxilimrfTs(0) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_1))
                        localTXILIMRF.TxilimrfTs(1) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_2))
                        localTXILIMRF.TxilimrfTs(2) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_3))
                        localTXILIMRF.TxilimrfTs(3) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_4))
                        localTXILIMRF.TxilimrfTs(4) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_5))
                        localTXILIMRF.TxilimrfTs(5) = TELTANORNetBase.QSSHPNET.HPStrToVBStr(New String(sHPInt.TxilimrfTs_6))
                        localTXILIMRF.TxilimrfEmpeRate(0) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_1), 6)
                        localTXILIMRF.TxilimrfEmpeRate(1) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_2), 6)
                        localTXILIMRF.TxilimrfEmpeRate(2) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_3), 6)
                        localTXILIMRF.TxilimrfEmpeRate(3) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_4), 6)
                        localTXILIMRF.TxilimrfEmpeRate(4) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_5), 6)
                        localTXILIMRF.TxilimrfEmpeRate(5) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeRate_6), 6)
                        ' Factors in this branch use the same converter and argument as the rates,
                        ' COMPToVar with 6, so EmpeFactor(i) and EmpeRate(i) are read identically
                        ' apart from their source field.
                        localTXILIMRF.TxilimrfEmpeFactor(0) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_1), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(1) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_2), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(2) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_3), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(3) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_4), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(4) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_5), 6)
                        localTXILIMRF.TxilimrfEmpeFactor(5) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmpeFactor_6), 6)
                        localTXILIMRF.TxilimrfEmprRate(0) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_1), 6)
                        localTXILIMRF.TxilimrfEmprRate(1) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_2), 6)
                        localTXILIMRF.TxilimrfEmprRate(2) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_3), 6)
                        localTXILIMRF.TxilimrfEmprRate(3) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_4), 6)
                        localTXILIMRF.TxilimrfEmprRate(4) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_5), 6)
                        localTXILIMRF.TxilimrfEmprRate(5) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprRate_6), 6)
                        localTXILIMRF.TxilimrfEmprFactor(0) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_1), 6)
                        localTXILIMRF.TxilimrfEmprFactor(1) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_2), 6)
                        localTXILIMRF.TxilimrfEmprFactor(2) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_3), 6)
                        localTXILIMRF.TxilimrfEmprFactor(3) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_4), 6)
                        localTXILIMRF.TxilimrfEmprFactor(4) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_5), 6)
                        localTXILIMRF.TxilimrfEmprFactor(5) = TELTANORNetBase.QSSHPNET.COMPToVar(New String(sHPInt.TxilimrfEmprFactor_6), 6)
                End Select
                ' This is reached only when every conversion succeeded. Because TXILIMRF is a
                ' Structure, the caller receives the value itself, not a reference shared with Me.
                Return localTXILIMRF
            Catch ex As Exception
                ' MsgBox is modal, so a failed parse halts here until someone dismisses the box,
                ' and only then is the exception raised.
                MsgBox("Error in Public FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text inside its own Message. Callers must read that text to see which
                ' conversion failed, because the original exception's type does not reach them.
                Throw New ApplicationException("Error in Public FromString.  Class>PERPAY and structure>TXILIMRF.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function
        ''' <summary>
        ''' Satisfies IMasterfileRetriever.ObjectToString by formatting Me through AsString with the
        ''' same format name. The obj argument is not read, so callers must invoke this on the
        ''' record they want written instead of passing that record in.
        ''' </summary>
        Public Overloads Function ObjectToString(obj As TELTANORNetBase.IMasterfileRetriever, DataFormatString As String) As String Implements TELTANORNetBase.IMasterfileRetriever.ObjectToString
            Return AsString(DataFormatString)
        End Function

        ''' <summary>
        ''' Satisfies IMasterfileRetriever.StringToObject by returning FromString's result, which is
        ''' boxed as the interface type because TXILIMRF is a Structure; casting it back yields a
        ''' copy. Like FromString, this also overwrites sQDBIInt or sHPInt on the instance it is
        ''' called on, and any conversion error arrives as FromString's ApplicationException after
        ''' the message box.
        ''' </summary>
        Public Overloads Function StringToObject(str As String, DataFormatString As String) As TELTANORNetBase.IMasterfileRetriever Implements TELTANORNetBase.IMasterfileRetriever.StringToObject
            Return FromString(str, DataFormatString)
        End Function
    End Structure
End Class
