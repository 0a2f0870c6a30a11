Imports ZaltaZa.DataService
Imports ZaltaZa.Tests

''' <summary>The rules of the purchase order lookup, through PurchaseDataRepository.</summary>
Public Class DataServiceRepositoryTests

    ''' <summary>
    ''' Runs the lookup for project 10 and supplier 3 and keeps only the PoNo column, in row order,
    ''' so the assertions can compare plain arrays.
    ''' </summary>
    Private Shared Function Orders(expired As Boolean, withStatus As Integer) As String()
        Dim table As DataTable = New PurchaseDataRepository().GetPurchaseOrderList("PO", 10, 3, expired, withStatus).Tables(0)
        Return table.AsEnumerable().Select(Function(r) r("PoNo").ToString()).ToArray()
    End Function

    <Fact>
    Public Sub Purchase_orders_leave_out_expired_ones_and_keep_only_approved_ones_on_request()
        ' Each seeded order differs in one way: PO-2 is past its validity, PO-3 has status 0 and
        ' PO-4 belongs to supplier 4.
        TestHost.Sql("DELETE FROM PurchaseOrder;" &
            "INSERT INTO PurchaseOrder (PO_Id, PoNo, ProjNo, SuppNo, PO_Date, ValidTill, Status) VALUES (1, 'PO-1', 10, 3, '2026-01-01', '2099-01-01', 1), (2, 'PO-2', 10, 3, '2026-01-01', '2020-01-01', 1)," &
            " (3, 'PO-3', 10, 3, '2026-01-01', '2099-01-01', 0), (4, 'PO-4', 10, 4, '2026-01-01', '2099-01-01', 1);")
        ' PO-2 drops out because it has expired, and PO-4 never appears because of its supplier.
        Assert.Equal({"PO-1", "PO-3"}, Orders(False, 0))
        ' Passing True for expired brings PO-2 back.
        Assert.Equal({"PO-1", "PO-2", "PO-3"}, Orders(True, 0))
        ' Status 1 also removes PO-3.
        Assert.Equal({"PO-1"}, Orders(False, 1))
    End Sub
End Class
