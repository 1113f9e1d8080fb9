' The page's jobs, through the running site as a browser uses it.
Public Class QuotationEnquiryTests
    ''' <summary>
    ''' Resolved against Browser.Site. It is also compared with a leading slash against the visited
    ''' paths.
    ''' </summary>
    Private Const Page As String = "PharmacyStore/QuotationEnquiry.aspx"

    ''' <summary>
    ''' Fills the entry row and clicks Add. hiditcode carries the item code that a lookup pick would
    ''' set. The type is N, B or P, which the line shows as No, Box or Pack.
    ''' </summary>
    Private Shared Sub AddLine(ByVal b As Browser, ByVal itCode As String, ByVal name As String, ByVal qty As String, Optional ByVal type As String = "N")
        b.Type("txtitem", name)
        b.Type("hiditcode", itCode)
        b.Type("txtqty", qty)
        b.Type("cmbQtyType", type)
        b.Click("imgAdd")
    End Sub

    ' A new form with two lines.
    Private Shared Function TwoLines() As Browser
        Dim b As New Browser
        AddLine(b, "IT001", "Paracetamol 500mg Tablet", "10")
        AddLine(b, "IT002", "Amoxicillin 250mg Capsule", "4", "B")
        Return b
    End Function

    ' A new form with remarks, the suppliers ticked and two lines, saved.
    Private Shared Function SavedEnquiry(ParamArray suppliers() As String) As Browser
        Dim b = TwoLines()
        b.Type("txtremarks", "Monthly stock")
        For Each su In suppliers
            b.Tick(su)
        Next
        b.Click("btnSave")
        ' Passing b.Html as the message shows the returned page when the assertion fails.
        Assert.True(b.Shows("Info", "Data Saved Successfully"), b.Html)
        Return b
    End Function

    Private Shared Function Search(ByVal b As Browser, ByVal enqNo As String, Optional ByVal enqDate As String = "") As List(Of String)
        ' Clicks btnView only where the page renders it, so Search works from each state the tests
        ' reach.
        If b.Names("btnView").Any() Then b.Click("btnView")
        b.Type("txtEnquiryNo", enqNo)
        b.Type("txtFrmDate", enqDate)
        b.Click("QuotSearch")
        Return b.Cells("TableData")
    End Function

    <Fact>
    Public Sub OpenScreen()
        ' Skips sign-in so that the redirect made by CheckSession can be seen.
        Dim b As New Browser(False)
        b.Open(Page)
        Assert.Equal("/SignIn.aspx", b.Visited.Last())
        b.Click("signin")
        Assert.Equal("/" & Page, b.Visited.Last())
        ' Six digits, as GetQuotationEnquiryNo formats them.
        Assert.Matches("^\d{6}$", b.Value("txtenqNo"))
        Assert.Equal(Date.Today.ToString("dd/MM/yyyy"), b.Value("txtEnqDate"))
        ' Sorts both sides so the order of suppliers on the page does not matter.
        Assert.Equal({"SU003", "SU002", "SU001"}.OrderBy(Function(s) s), b.Names("hdnSupCode").Select(Function(n) b.Fields(n)).OrderBy(Function(s) s))
        Assert.Contains("Carewell Pharma Agencies", b.Html)
        ' One sample supplier must be listed and another must not.
        Assert.DoesNotContain("Northside Medical Supplies", b.Html)
        Assert.Empty(b.Cells("ItemClass"))
        ' Only the entry row exists, so no line is being edited.
        Assert.Single(b.Names("txtitem"))
    End Sub

    <Fact>
    Public Sub AddLineShowsFormattedQuantityAndType()
        Dim b As New Browser
        AddLine(b, "IT003", "Cetirizine 10mg Tablet", "12", "P")
        AddLine(b, "IT004", "Normal Saline 500ml", "3")
        ' Lines are numbered from 1, and quantities show two decimals: 12 becomes 12.00 and 3
        ' becomes 3.00.
        Assert.Equal({"1 Cetirizine 10mg Tablet 12.00 Pack", "2 Normal Saline 500ml 3.00 No"}, b.Cells("ItemClass"))
        Assert.Equal("", b.Value("txtitem"))
    End Sub

    <Fact>
    Public Sub AddLineWarnings()
        Dim b As New Browser
        ' A blank item is checked before the quantity.
        AddLine(b, "", "", "1")
        Assert.True(b.Shows("Warning", "Item cannot be blank"))
        AddLine(b, "IT001", "Paracetamol 500mg Tablet", "")
        Assert.True(b.Shows("Warning", "Qty cannot be blank"))
        AddLine(b, "IT001", "Paracetamol 500mg Tablet", "1")
        AddLine(b, "IT001", "Paracetamol 500mg Tablet", "2")
        ' The second add of IT001 is rejected and the first line stays, so one row remains.
        Assert.True(b.Shows("Warning", "Item Duplicate"))
        Assert.Single(b.Cells("ItemClass"))
    End Sub

    <Fact>
    Public Sub WarningRunsAfterPartialPostback()
        Dim b As New Browser
        ' The answer is the UpdatePanel's delta, in which startup scripts from RunScript appear as
        ' scriptStartupBlock entries.
        b.Click("imgAdd", partialPostback:=True)
        Assert.Contains("|scriptStartupBlock|ScriptContentNoTags|ShowError('Warning','Item cannot be blank');|", b.Html)
        Assert.Contains("|scriptStartupBlock|ScriptContentNoTags|SetDatatable();|", b.Html)
    End Sub

    <Fact>
    Public Sub EditLineReplacesItInPlace()
        Dim b = TwoLines()
        ' Index 0 is the first line's edit button.
        b.Click("imgedit", 0)
        Assert.Equal("Paracetamol 500mg Tablet", b.Value("txtitem"))
        Assert.Equal("10.00", b.Value("txtqty"))
        b.Type("txtqty", "7")
        b.Type("cmbQtyType", "P")
        b.Click("imgAdd")
        ' The edited line keeps position 1, and the other line is unchanged.
        Assert.Equal({"1 Paracetamol 500mg Tablet 7.00 Pack", "2 Amoxicillin 250mg Capsule 4.00 Box"}, b.Cells("ItemClass"))
    End Sub

    <Fact>
    Public Sub DeleteLine()
        Dim b = TwoLines()
        b.Click("imgDelete", 0)
        ' The remaining line is renumbered from 2 to 1.
        Assert.Equal({"1 Amoxicillin 250mg Capsule 4.00 Box"}, b.Cells("ItemClass"))
    End Sub

    <Fact>
    Public Sub ClearEntryRow()
        Dim b As New Browser
        b.Type("txtitem", "Paracetamol 500mg Tablet")
        b.Type("hiditcode", "IT001")
        b.Type("txtqty", "3")
        b.Type("cmbQtyType", "B")
        b.Click("imgbtnclear")
        ' The type list resets to N, not to an empty value.
        Assert.Equal({"", "", "", "N"}, {"txtitem", "hiditcode", "txtqty", "cmbQtyType"}.Select(Function(id) b.Value(id)))
    End Sub

    <Fact>
    Public Sub SaveWritesOneEnquiryPerSupplierUnderOneNumber()
        Dim b = SavedEnquiry("SU001", "SU003")
        Dim enqNo = b.Value("txtenqNo")
        ' Names lists only enabled inputs, so no supplier box is enabled after saving.
        Assert.Empty(b.Names("chkRoWSelect"))
        Dim boxes = Regex.Matches(b.Html, "<input[^>]*chkRoWSelect[^>]*>").Cast(Of Match).Select(Function(m) m.Value)
        Assert.Equal(3, boxes.Count(Function(box) box.Contains("disabled=""disabled""")))
        ' All three boxes are disabled, and exactly one is checked after saving two.
        Assert.Equal(1, boxes.Count(Function(box) box.Contains("checked=""checked""")))
        Assert.NotEmpty(b.Names("btnEnqCancel"))
        Assert.NotEmpty(b.Names("btnPrint"))
        ' Both suppliers' enquiries share the one number, so the search finds two rows.
        Dim rows = Search(b, enqNo)
        Assert.Equal(2, rows.Count)
        Assert.All(rows, Sub(r) Assert.Contains(enqNo & " " & Date.Today.ToString("dd/MM/yyyy"), r))
        ' The list row shows the remarks followed by "...".
        Assert.Contains(rows, Function(r) r.Contains("Medline Distributors Monthly stock..."))
        Assert.Contains(rows, Function(r) r.Contains("Sunrise Surgicals"))
    End Sub

    <Fact>
    Public Sub SaveWarnings()
        Dim b As New Browser
        AddLine(b, "IT001", "Paracetamol 500mg Tablet", "1")
        b.Click("btnSave")
        ' The save checks run in this order: remarks, then supplier, then items.
        Assert.True(b.Shows("Warning", "Remarks cannot be blank"))
        b.Type("txtremarks", "Urgent")
        b.Click("btnSave")
        Assert.True(b.Shows("Warning", "Please Select Supplier"))
        b.Click("imgDelete", 0)
        b.Tick("SU001")
        b.Click("btnSave")
        ' Deleting the only line after a supplier is ticked reaches the item check.
        Assert.True(b.Shows("Warning", "Cannot save without adding any item"))
    End Sub

    <Fact>
    Public Sub SearchFiltersOnNumberAndDate()
        Dim b = SavedEnquiry("SU002")
        Dim enqNo = b.Value("txtenqNo")
        ' A number typed without leading zeros, such as "42" for "000042", still finds the
        ' enquiry.
        Assert.Single(Search(b, CInt(enqNo).ToString(), Date.Today.ToString("dd/MM/yyyy")))
        Assert.Empty(Search(b, enqNo, Date.Today.AddDays(-1).ToString("dd/MM/yyyy")))
        ' A date alone is enough criteria; rows saved by other tests may appear as well.
        Assert.Contains("Carewell Pharma Agencies", String.Join("", Search(b, "", Date.Today.ToString("dd/MM/yyyy"))))
        Search(b, "")
        ' Neither a number nor a date gives the warning.
        Assert.True(b.Shows("Warning", "Please Enter Any Search Criteria"))
    End Sub

    <Fact>
    Public Sub OpenFoundEnquiryAndCloseSearch()
        Dim first = SavedEnquiry("SU001")
        ' A second browser has its own session, so the enquiry is loaded from the database rather
        ' than from page state.
        Dim b As New Browser
        Search(b, first.Value("txtenqNo"))
        ' Copies the value of the second hidqueslno input, in page order, into the one named
        ' exactly hidqueslno before btnSelect posts it.
        b.Fields("hidqueslno") = b.Fields(b.Names("hidqueslno")(1))
        b.Click("btnSelect")
        Assert.Equal(first.Value("txtenqNo"), b.Value("txtenqNo"))
        Assert.Equal("Monthly stock", b.Value("txtremarks"))
        Assert.Equal(2, b.Cells("ItemClass").Count)
        b.Click("btnView")
        b.Click("btnclose")
        Assert.Equal("", b.Value("txtremarks"))
        ' Closing the search clears the form and enables the supplier boxes again.
        Assert.NotEmpty(b.Names("chkRoWSelect"))
    End Sub

    <Fact>
    Public Sub EditSavedEnquiryNeedsReasonAndReplacesLines()
        Dim b = SavedEnquiry("SU002")
        b.Type("txtremarks", "Revised")
        b.Click("imgDelete", 0)
        AddLine(b, "IT005", "Surgical Gloves Size 7", "20", "B")
        b.Click("btnSave")
        ' Saving an already saved enquiry asks for a reason through BtnSaveEdit; an empty reason
        ' is refused.
        b.Click("BtnSaveEdit")
        Assert.True(b.Shows("Warning", "Reason connot be blank"))
        b.Type("txtReason", "Supplier asked")
        b.Click("BtnSaveEdit")
        Assert.True(b.Shows("Info", "Data Saved Successfully"), b.Html)
        Assert.Empty(b.Names("txtReason"))
        Assert.Equal("Revised", b.Value("txtremarks"))
        ' The old first line is gone and the new one is appended, numbered 1 and 2.
        Assert.Equal({"1 Amoxicillin 250mg Capsule 4.00 Box", "2 Surgical Gloves Size 7 20.00 Box"}, b.Cells("ItemClass"))
    End Sub

    <Fact>
    Public Sub CancelMakesEnquiryReadOnlyAndMarksItCN()
        Dim b = SavedEnquiry("SU003")
        Dim enqNo = b.Value("txtenqNo")
        b.Click("btnEnqCancel")
        b.Click("btnResonDialogClose")
        Assert.Empty(b.Names("txtReason"))
        b.Click("btnEnqCancel")
        ' The cancel dialog offers no BtnSaveEdit, unlike the edit dialog.
        Assert.Empty(b.Names("BtnSaveEdit"))
        b.Type("txtReason", "Not needed")
        b.Click("btncancelEnq")
        Assert.True(b.Shows("Info", "Data Cancelled Successfully"), b.Html)
        Assert.Equal(2, b.Cells("ItemClass").Count)
        ' A cancelled enquiry still lists its lines but offers no edit, delete or entry row.
        Assert.Empty(b.Names("imgedit").Concat(b.Names("imgDelete")).Concat(b.Names("txtitem")))
        Assert.Empty(b.Names("btnSave").Concat(b.Names("btnEnqCancel")).Concat(b.Names("btnPrint")))
        Search(b, enqNo)
        ' The search row of a cancelled enquiry carries this title.
        Assert.Matches("<div title='Cancelled Quotation Enquiry'\s+class", b.Html)
    End Sub

    <Fact>
    Public Sub NewGivesFreshFormWithNextNumber()
        Dim b = SavedEnquiry("SU001")
        Dim enqNo = CInt(b.Value("txtenqNo"))
        b.Click("btnNew")
        ' The next number is the saved one plus 1, padded to six digits.
        Assert.Equal((enqNo + 1).ToString("000000"), b.Value("txtenqNo"))
        Assert.Equal("", b.Value("txtremarks"))
        Assert.Empty(b.Cells("ItemClass"))
        Assert.Empty(b.Names("btnEnqCancel"))
    End Sub

    <Fact>
    Public Sub PrintShownEnquiry()
        Dim b = SavedEnquiry("SU002")
        b.Click("btnPrint")
        ' Printing registers window.print() and keeps the shown lines.
        Assert.Contains("window.print();", b.Html)
        Assert.Equal(2, b.Cells("ItemClass").Count)
    End Sub

    <Fact>
    Public Sub CloseLeavesScreen()
        Dim b As New Browser
        b.Click("btnCancel")
        ' Leaving the screen ends, after redirects, on the sign-in page.
        Assert.Equal("/SignIn.aspx", b.Visited.Last())
    End Sub

    <Fact>
    Public Sub LookupAnswersItemsAndTheStoresSuppliers()
        Const Lookup As String = "PharmacyStore/PharmacyStoreAjaxRequest.aspx?ReqType="
        Dim b As New Browser
        b.Open(Lookup & "INPN_GetPurchaseorderMedicineDetails&Word=tab")
        ' "tab" matches two item names, returned in name order.
        Assert.Equal("[{""code"":""IT003"",""name"":""Cetirizine 10mg Tablet""},{""code"":""IT001"",""name"":""Paracetamol 500mg Tablet""}]", b.Html)
        b.Open(Lookup & "INPN_GetStoreSupplierDetails&Word=med")
        ' Only suppliers of the signed-in store are searched.
        Assert.Equal("[{""code"":""SU001"",""name"":""Medline Distributors""}]", b.Html)
        b.Open(Lookup & "INPN_GetPurchaseorderMedicineDetails&Word=zzz")
        ' No match gives an empty JSON array.
        Assert.Equal("[]", b.Html)
    End Sub
End Class
