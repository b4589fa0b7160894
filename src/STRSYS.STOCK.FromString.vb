' Converts one fixed-layout text record into a STOCK value and, through ObjectToString, turns a
' STOCK back into text for the IMasterfileRetriever interface. FromString picks a layout from
' DataFormatString and first splits the raw string into the matching intermediate layout, sQDBIInt
' or sHPInt. It then copies each piece into a new STOCK through a per-type helper: HPStrToVBStr
' for text, a numeric helper for quantities and amounts, and a date helper for dates. Option
' Strict Off matters here because the HP branch assigns COMPToVar and COMP3ToVar results straight
' to the STOCK fields without CDbl, which relies on implicit conversion.
Option Strict Off
Option Explicit On


Imports LorroZo.TELTANORNetBase

Partial Public Class STRSYS
    Partial Public Structure STOCK
        Implements TELTANORNetBase.IMasterfileRetriever

        ''' <summary>
        ''' Builds and returns a new STOCK; it does not fill Me. It does assign sQDBIInt or sHPInt,
        ''' which are not local to this method, so the last split layout stays in that member after
        ''' the call. Any exception from splitting or converting reaches the Catch at the end.
        ''' </summary>
        Public Function FromString(ByVal str As String, ByVal DataFormatString As String) As STRSYS.STOCK
            Try
                ' The returned record is built in CON. The indexed writes to AddWlNo and
                ' PriorFyNetIssues below need this constructor to have sized those arrays to at
                ' least 10 and 5 entries. If they are Nothing or too short, the first indexed
                ' write throws and the Catch handles it.
                Dim CON As New STRSYS.STOCK(Nothing)
                ' The format name is compared after trimming and upper-casing, so " qdbi " selects
                ' the QDBI branch. Every other value, including an empty string, falls to Case
                ' Else and is read with the HP layout.
                Select Case Trim(UCase(DataFormatString))
                    Case "QDBI"
                        ' Splits the raw record into the QDBI field layout. Each field is then
                        ' read with New String(...), which turns the field's characters into a
                        ' String before conversion.
                        sQDBIInt = sQDBIInt.FromString(str)
                        With CON
                            ' The QDBI layout has one district, one warehouse, one year and one
                            ' number field. Each of them feeds several STOCK keys: DiNo, Dist,
                            ' SkDiNo and DistNo all come from sQDBIInt.DiNo; WhNo, Whouse and
                            ' SkWhNo from WhNo; YrNo and Year from YrNo; No and SkNo from No. Only
                            ' the district keys go through DeflateString with the same 2, "0",
                            ' True arguments. The others use the same converter as their sibling
                            ' keys, so the aliased keys always agree.
                            .DiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                            .WhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                            ' The year goes through QDBIYearToVBStr with "XX" as its second
                            ' argument, rather than through the plain HPStrToVBStr used for the
                            ' year in the HP branch.
                            .YrNo = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                            .No = HPStrToVBStr(New String(sQDBIInt.No))
                            .Dist = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                            .Whouse = HPStrToVBStr(New String(sQDBIInt.WhNo))
                            .Year = QDBIYearToVBStr(New String(sQDBIInt.YrNo), "XX")
                            .SkDiNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                            .SkWhNo = HPStrToVBStr(New String(sQDBIInt.WhNo))
                            .SkNo = HPStrToVBStr(New String(sQDBIInt.No))
                            .DistNo = DeflateString(New String(sQDBIInt.DiNo), 2, "0", True)
                            .ScNo = HPStrToVBStr(New String(sQDBIInt.ScNo))
                            .WlNo = HPStrToVBStr(New String(sQDBIInt.WlNo))
                            ' The source fields are numbered from 1 and the array is zero-based,
                            ' so the index is the suffix minus one. For example, AddWlNo_3 lands
                            ' in AddWlNo(2) and AddWlNo_10 in AddWlNo(9).
                            .AddWlNo(0) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_1))
                            .AddWlNo(1) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_2))
                            .AddWlNo(2) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_3))
                            .AddWlNo(3) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_4))
                            .AddWlNo(4) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_5))
                            .AddWlNo(5) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_6))
                            .AddWlNo(6) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_7))
                            .AddWlNo(7) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_8))
                            .AddWlNo(8) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_9))
                            .AddWlNo(9) = HPStrToVBStr(New String(sQDBIInt.AddWlNo_10))
                            .Desc = HPStrToVBStr(New String(sQDBIInt.Desc))
                            .DescShort = HPStrToVBStr(New String(sQDBIInt.DescShort))
                            .UnitIssue = HPStrToVBStr(New String(sQDBIInt.UnitIssue))
                            .UnitOrder = HPStrToVBStr(New String(sQDBIInt.UnitOrder))
                            ' QDBI numbers are read by QDBISignedNumToVar and made Double by CDbl,
                            ' so a result CDbl cannot convert raises an exception into the Catch.
                            ' The second argument is 2 for ratios, quantities and
                            ' InitValue/EndValue, and 4 for InitAup, the unit prices, SurchgPer
                            ' and RestockFee.
                            .RatioUoo = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RatioUoo), 2))
                            .RatioUoi = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RatioUoi), 2))
                            .CatFlag = HPStrToVBStr(New String(sQDBIInt.CatFlag))
                            .Status = HPStrToVBStr(New String(sQDBIInt.Status))
                            .ReOrder = CDbl(QDBISignedNumToVar(New String(sQDBIInt.ReOrder), 2))
                            .MaxOnhand = CDbl(QDBISignedNumToVar(New String(sQDBIInt.MaxOnhand), 2))
                            .LowIssue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.LowIssue), 2))
                            .HighIssue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.HighIssue), 2))
                            .MaxIssue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.MaxIssue), 2))
                            .MaxIbissue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.MaxIbissue), 2))
                            .MaxOborder = CDbl(QDBISignedNumToVar(New String(sQDBIInt.MaxOborder), 2))
                            .InitInventory = CDbl(QDBISignedNumToVar(New String(sQDBIInt.InitInventory), 2))
                            .InitValue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.InitValue), 2))
                            ' This is one of the fields read with 4 instead of 2. In the HP branch
                            ' the same field goes through COMP3ToVar with 4 as its last argument.
                            .InitAup = CDbl(QDBISignedNumToVar(New String(sQDBIInt.InitAup), 4))
                            .Adjustments = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Adjustments), 2))
                            .Credits = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Credits), 2))
                            .Orders = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Orders), 2))
                            .ReceiptsUoo = CDbl(QDBISignedNumToVar(New String(sQDBIInt.ReceiptsUoo), 2))
                            .ReceiptsUoi = CDbl(QDBISignedNumToVar(New String(sQDBIInt.ReceiptsUoi), 2))
                            .Damaged = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Damaged), 2))
                            .OnOrder = CDbl(QDBISignedNumToVar(New String(sQDBIInt.OnOrder), 2))
                            .OnBorder = CDbl(QDBISignedNumToVar(New String(sQDBIInt.OnBorder), 2))
                            .Issued = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Issued), 2))
                            .IssuedBissue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.IssuedBissue), 2))
                            .AddWhSurcharge = HPStrToVBStr(New String(sQDBIInt.AddWhSurcharge))
                            .AddScSurcharge = HPStrToVBStr(New String(sQDBIInt.AddScSurcharge))
                            .AddSkSurcharge = HPStrToVBStr(New String(sQDBIInt.AddSkSurcharge))
                            .SurchgPer = CDbl(QDBISignedNumToVar(New String(sQDBIInt.SurchgPer), 4))
                            .RestockFee = CDbl(QDBISignedNumToVar(New String(sQDBIInt.RestockFee), 4))
                            .RestockFeeInd = HPStrToVBStr(New String(sQDBIInt.RestockFeeInd))
                            .CalcCup = HPStrToVBStr(New String(sQDBIInt.CalcCup))
                            .ScAcct = HPStrToVBStr(New String(sQDBIInt.ScAcct))
                            .AvgUnitPrice = CDbl(QDBISignedNumToVar(New String(sQDBIInt.AvgUnitPrice), 4))
                            .ChgUnitPrice = CDbl(QDBISignedNumToVar(New String(sQDBIInt.ChgUnitPrice), 4))
                            ' Dates in this layout are read by HPUnsignedNumToVBDate, while the HP
                            ' branch reads the same dates with COMPToVBDate.
                            .LastOrderDate = HPUnsignedNumToVBDate(New String(sQDBIInt.LastOrderDate))
                            .LastOrderPrice = CDbl(QDBISignedNumToVar(New String(sQDBIInt.LastOrderPrice), 4))
                            .LastRecDate = HPUnsignedNumToVBDate(New String(sQDBIInt.LastRecDate))
                            .LastRecPrice = CDbl(QDBISignedNumToVar(New String(sQDBIInt.LastRecPrice), 4))
                            .LastPoNo = HPStrToVBStr(New String(sQDBIInt.LastPoNo))
                            .LastVendor = HPStrToVBStr(New String(sQDBIInt.LastVendor))
                            .EndInventory = CDbl(QDBISignedNumToVar(New String(sQDBIInt.EndInventory), 2))
                            .EndValue = CDbl(QDBISignedNumToVar(New String(sQDBIInt.EndValue), 2))
                            .EncIssues = CDbl(QDBISignedNumToVar(New String(sQDBIInt.EncIssues), 2))
                            .EncBissues = CDbl(QDBISignedNumToVar(New String(sQDBIInt.EncBissues), 2))
                            .Cancelled = CDbl(QDBISignedNumToVar(New String(sQDBIInt.Cancelled), 2))
                            .DateAdded = HPUnsignedNumToVBDate(New String(sQDBIInt.DateAdded))
                            .DateChged = HPUnsignedNumToVBDate(New String(sQDBIInt.DateChged))
                            .OprIdAdd = HPStrToVBStr(New String(sQDBIInt.OprIdAdd))
                            .OprIdChg = HPStrToVBStr(New String(sQDBIInt.OprIdChg))
                            ' TimeStamp is the only numeric field in this branch not wrapped in
                            ' CDbl, and it uses HPUnsignedNumToVar with 0 instead of
                            ' QDBISignedNumToVar.
                            .TimeStamp = HPUnsignedNumToVar(New String(sQDBIInt.TimeStamp), 0)
                            .DateUsed = HPUnsignedNumToVBDate(New String(sQDBIInt.DateUsed))
                            .OprIdUse = HPStrToVBStr(New String(sQDBIInt.OprIdUse))
                            .LastTransType = HPStrToVBStr(New String(sQDBIInt.LastTransType))
                            .LastTransNo = HPStrToVBStr(New String(sQDBIInt.LastTransNo))
                            ' As with AddWlNo, source suffixes 1 to 5 map to indexes 0 to 4. This
                            ' branch never sets Rfu, so CON keeps whatever the constructor gave
                            ' it.
                            .PriorFyNetIssues(0) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PriorFyNetIssues_1), 2))
                            .PriorFyNetIssues(1) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PriorFyNetIssues_2), 2))
                            .PriorFyNetIssues(2) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PriorFyNetIssues_3), 2))
                            .PriorFyNetIssues(3) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PriorFyNetIssues_4), 2))
                            .PriorFyNetIssues(4) = CDbl(QDBISignedNumToVar(New String(sQDBIInt.PriorFyNetIssues_5), 2))
                        End With

                    Case Else
                        ' Splits the record into the HP layout. Unlike QDBI, this layout has its
                        ' own field for every key (Dist, Whouse, Year, SkDiNo, SkWhNo, SkNo,
                        ' DistNo), so each STOCK key is read from its own source.
                        sHPInt = sHPInt.FromString(str)
                        With CON
                            ' All text fields in this branch go through HPStrToVBStr with no
                            ' padding or year handling.
                            .DiNo = HPStrToVBStr(New String(sHPInt.DiNo))
                            .WhNo = HPStrToVBStr(New String(sHPInt.WhNo))
                            .YrNo = HPStrToVBStr(New String(sHPInt.YrNo))
                            .No = HPStrToVBStr(New String(sHPInt.No))
                            .Dist = HPStrToVBStr(New String(sHPInt.Dist))
                            .Whouse = HPStrToVBStr(New String(sHPInt.Whouse))
                            .Year = HPStrToVBStr(New String(sHPInt.Year))
                            .SkDiNo = HPStrToVBStr(New String(sHPInt.SkDiNo))
                            .SkWhNo = HPStrToVBStr(New String(sHPInt.SkWhNo))
                            .SkNo = HPStrToVBStr(New String(sHPInt.SkNo))
                            .DistNo = HPStrToVBStr(New String(sHPInt.DistNo))
                            .ScNo = HPStrToVBStr(New String(sHPInt.ScNo))
                            .WlNo = HPStrToVBStr(New String(sHPInt.WlNo))
                            .AddWlNo(0) = HPStrToVBStr(New String(sHPInt.AddWlNo_1))
                            .AddWlNo(1) = HPStrToVBStr(New String(sHPInt.AddWlNo_2))
                            .AddWlNo(2) = HPStrToVBStr(New String(sHPInt.AddWlNo_3))
                            .AddWlNo(3) = HPStrToVBStr(New String(sHPInt.AddWlNo_4))
                            .AddWlNo(4) = HPStrToVBStr(New String(sHPInt.AddWlNo_5))
                            .AddWlNo(5) = HPStrToVBStr(New String(sHPInt.AddWlNo_6))
                            .AddWlNo(6) = HPStrToVBStr(New String(sHPInt.AddWlNo_7))
                            .AddWlNo(7) = HPStrToVBStr(New String(sHPInt.AddWlNo_8))
                            .AddWlNo(8) = HPStrToVBStr(New String(sHPInt.AddWlNo_9))
                            .AddWlNo(9) = HPStrToVBStr(New String(sHPInt.AddWlNo_10))
                            .Desc = HPStrToVBStr(New String(sHPInt.Desc))
                            .DescShort = HPStrToVBStr(New String(sHPInt.DescShort))
                            .UnitIssue = HPStrToVBStr(New String(sHPInt.UnitIssue))
                            .UnitOrder = HPStrToVBStr(New String(sHPInt.UnitOrder))
                            ' Counts, ratios and quantities use COMPToVar with 0, while the QDBI
                            ' branch reads the same fields with 2. A change to one branch's
                            ' numeric handling does not carry over to the other.
                            .RatioUoo = COMPToVar(New String(sHPInt.RatioUoo), 0)
                            .RatioUoi = COMPToVar(New String(sHPInt.RatioUoi), 0)
                            .CatFlag = HPStrToVBStr(New String(sHPInt.CatFlag))
                            .Status = HPStrToVBStr(New String(sHPInt.Status))
                            .ReOrder = COMPToVar(New String(sHPInt.ReOrder), 0)
                            .MaxOnhand = COMPToVar(New String(sHPInt.MaxOnhand), 0)
                            .LowIssue = COMPToVar(New String(sHPInt.LowIssue), 0)
                            .HighIssue = COMPToVar(New String(sHPInt.HighIssue), 0)
                            .MaxIssue = COMPToVar(New String(sHPInt.MaxIssue), 0)
                            .MaxIbissue = COMPToVar(New String(sHPInt.MaxIbissue), 0)
                            .MaxOborder = COMPToVar(New String(sHPInt.MaxOborder), 0)
                            .InitInventory = COMPToVar(New String(sHPInt.InitInventory), 0)
                            ' Money fields use COMP3ToVar. Its last argument matches the number
                            ' the QDBI branch passes for the same field: 2 for InitValue and
                            ' EndValue, and 4 for InitAup, the unit prices, SurchgPer and
                            ' RestockFee. The middle argument varies by field (9, 7 or 3).
                            .InitValue = COMP3ToVar(New String(sHPInt.InitValue), 9, 2)
                            .InitAup = COMP3ToVar(New String(sHPInt.InitAup), 7, 4)
                            .Adjustments = COMPToVar(New String(sHPInt.Adjustments), 0)
                            .Credits = COMPToVar(New String(sHPInt.Credits), 0)
                            .Orders = COMPToVar(New String(sHPInt.Orders), 0)
                            .ReceiptsUoo = COMPToVar(New String(sHPInt.ReceiptsUoo), 0)
                            .ReceiptsUoi = COMPToVar(New String(sHPInt.ReceiptsUoi), 0)
                            .Damaged = COMPToVar(New String(sHPInt.Damaged), 0)
                            .OnOrder = COMPToVar(New String(sHPInt.OnOrder), 0)
                            .OnBorder = COMPToVar(New String(sHPInt.OnBorder), 0)
                            .Issued = COMPToVar(New String(sHPInt.Issued), 0)
                            .IssuedBissue = COMPToVar(New String(sHPInt.IssuedBissue), 0)
                            .AddWhSurcharge = HPStrToVBStr(New String(sHPInt.AddWhSurcharge))
                            .AddScSurcharge = HPStrToVBStr(New String(sHPInt.AddScSurcharge))
                            .AddSkSurcharge = HPStrToVBStr(New String(sHPInt.AddSkSurcharge))
                            ' SurchgPer and RestockFee share the argument pair 3, 4. The price
                            ' fields below use 7, 4 and the value fields use 9, 2.
                            .SurchgPer = COMP3ToVar(New String(sHPInt.SurchgPer), 3, 4)
                            .RestockFee = COMP3ToVar(New String(sHPInt.RestockFee), 3, 4)
                            .RestockFeeInd = HPStrToVBStr(New String(sHPInt.RestockFeeInd))
                            .CalcCup = HPStrToVBStr(New String(sHPInt.CalcCup))
                            .ScAcct = HPStrToVBStr(New String(sHPInt.ScAcct))
                            .AvgUnitPrice = COMP3ToVar(New String(sHPInt.AvgUnitPrice), 7, 4)
                            .ChgUnitPrice = COMP3ToVar(New String(sHPInt.ChgUnitPrice), 7, 4)
                            ' Date fields in this layout go through COMPToVBDate, and every date
                            ' here uses that same helper.
                            .LastOrderDate = COMPToVBDate(New String(sHPInt.LastOrderDate))
                            .LastOrderPrice = COMP3ToVar(New String(sHPInt.LastOrderPrice), 7, 4)
                            .LastRecDate = COMPToVBDate(New String(sHPInt.LastRecDate))
                            .LastRecPrice = COMP3ToVar(New String(sHPInt.LastRecPrice), 7, 4)
                            .LastPoNo = HPStrToVBStr(New String(sHPInt.LastPoNo))
                            .LastVendor = HPStrToVBStr(New String(sHPInt.LastVendor))
                            .EndInventory = COMPToVar(New String(sHPInt.EndInventory), 0)
                            .EndValue = COMP3ToVar(New String(sHPInt.EndValue), 9, 2)
                            .EncIssues = COMPToVar(New String(sHPInt.EncIssues), 0)
                            .EncBissues = COMPToVar(New String(sHPInt.EncBissues), 0)
                            .Cancelled = COMPToVar(New String(sHPInt.Cancelled), 0)
                            .DateAdded = COMPToVBDate(New String(sHPInt.DateAdded))
                            .DateChged = COMPToVBDate(New String(sHPInt.DateChged))
                            .OprIdAdd = HPStrToVBStr(New String(sHPInt.OprIdAdd))
                            .OprIdChg = HPStrToVBStr(New String(sHPInt.OprIdChg))
                            ' TimeStamp is read like the other COMP counts, with COMPToVar and 0.
                            .TimeStamp = COMPToVar(New String(sHPInt.TimeStamp), 0)
                            .DateUsed = COMPToVBDate(New String(sHPInt.DateUsed))
                            .OprIdUse = HPStrToVBStr(New String(sHPInt.OprIdUse))
                            .LastTransType = HPStrToVBStr(New String(sHPInt.LastTransType))
                            .LastTransNo = HPStrToVBStr(New String(sHPInt.LastTransNo))
                            .PriorFyNetIssues(0) = COMPToVar(New String(sHPInt.PriorFyNetIssues_1), 0)
                            .PriorFyNetIssues(1) = COMPToVar(New String(sHPInt.PriorFyNetIssues_2), 0)
                            .PriorFyNetIssues(2) = COMPToVar(New String(sHPInt.PriorFyNetIssues_3), 0)
                            .PriorFyNetIssues(3) = COMPToVar(New String(sHPInt.PriorFyNetIssues_4), 0)
                            .PriorFyNetIssues(4) = COMPToVar(New String(sHPInt.PriorFyNetIssues_5), 0)
                            ' Rfu is copied only for the HP layout, which is the only one of the
                            ' two branches that reads it.
                            .Rfu = HPStrToVBStr(New String(sHPInt.Rfu))
                        End With
                End Select

                ' STOCK is a structure, so the caller receives its own copy of CON.
                Return CON
            Catch ex As Exception
                ' The message box appears before the rethrow, so in an interactive session the
                ' caller gets the exception only after the box is dismissed.
                MsgBox("Error in Public FromString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
                ' The new ApplicationException carries the original message and stack trace only
                ' as text inside its own message. The caught exception is not attached as
                ' InnerException, so callers cannot inspect its type.
                Throw New ApplicationException("Error in Public FromString.  Class>STRSYS and structure>STOCK.  message>" & ex.Message.ToString & "<stacktrace>" & ex.StackTrace.ToString)
            End Try
        End Function


        ''' <summary>
        ''' Implements IMasterfileRetriever.ObjectToString. The obj argument is never read: the text
        ''' comes from the structure this method is called on.
        ''' </summary>
        Public Function ObjectToString(ByVal obj As IMasterfileRetriever, ByVal DataFormatString As String) As String Implements IMasterfileRetriever.ObjectToString
            ' Serialization is handed to AsString, which receives the same DataFormatString that
            ' FromString uses to pick its layout.
            Return AsString(DataFormatString)
        End Function

    End Structure

End Class
