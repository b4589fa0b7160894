' Writes a MENU.USERS record in the HP and QDBI layouts and reads each back.
Module Program
    Sub Main()
        Dim user As New MENU.USERS(Nothing)
        user.UserName = "JSMITH"
        user.Screen = "PAYROLL"
        user.Printx = 12
        user.DistNo = "05"
        user.SiteNo = 258
        user.Year = "24"
        user.AuditDate = #1/1/2000#
        For Each layout As String In {"HP", "QDBI"}
            Dim record As String = user.AsString(layout)
            ' Printing the record's length beside GetSize for the same layout shows whether the
            ' two agree, and characters 1 and 2 print as "?" so they stay visible.
            Console.WriteLine("{0} record, {1} of {2} chars: [{3}]", layout, record.Length, MENU.USERS.GetSize(layout), record.Replace(Chr(1), "?").Replace(Chr(2), "?"))
            Dim back As MENU.USERS = user.FromString(record, layout)
            ' The fixed yyyy-MM-dd format lets the read-back date be compared directly with the
            ' date set above.
            Console.WriteLine("  read back: UserName={0} Screen={1} Printx={2} DistNo={3} SiteNo={4} Year={5} AuditDate={6:yyyy-MM-dd}",
                              back.UserName, back.Screen, back.Printx, back.DistNo, back.SiteNo, back.Year, back.AuditDate)
        Next
    End Sub
End Module
